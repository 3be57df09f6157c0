using System;
using System.Text;

namespace ZALTETIX.Common
{
	/// <summary>
	/// TCP commanders
	/// </summary>
	public enum ZALTETIXCommandType
	{
		VER = 0,
		INS,
		UPD,
		DEL,
		SEL,

		INR,	// insert rule
		UPR,	// update rule
		DER,	// delete rule
		SER,

		CLR,	// clear rule log
		BYE,	// close tcp connection
		RPT,	// Test request
		SQL,	// execute sql command
		URG		// Update all saved requests GMT
	}

	/// <summary>
	/// Command class to send via tcp.
	/// </summary>
	public class ZALTETIXCommand
	{
		public ZALTETIXCommandType Command = ZALTETIXCommandType.VER;
		public string Data = "";

		/// <summary>
		/// Default constructor
		/// </summary>
		public ZALTETIXCommand()
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="data">Command bytes received from stream.</param>
		public ZALTETIXCommand(byte[] data)
		{
			Parse(data);
		}

		/// <summary>
		/// parse data from stream
		/// </summary>
		/// <param name="data">Command bytes received from stream.</param>
		public void Parse(byte[] data)
		{
			switch (data.Length < 3 ? "" : Encoding.ASCII.GetString(data,0,3).ToUpper())
			{
				case "INS":
					Command = ZALTETIXCommandType.INS;
					break;
				case "UPD":
					Command = ZALTETIXCommandType.UPD;
					break;
				case "DEL":
					Command = ZALTETIXCommandType.DEL;
					break;
				case "SEL":
					Command = ZALTETIXCommandType.SEL;
					break;

				case "INR":
					Command = ZALTETIXCommandType.INR;
					break;
				case "UPR":
					Command = ZALTETIXCommandType.UPR;
					break;
				case "DER":
					Command = ZALTETIXCommandType.DER;
					break;
				case "SER":
					Command = ZALTETIXCommandType.SER;
					break;
				
				case "CLR":
					Command = ZALTETIXCommandType.CLR;
					break;
				case "RPT":
					Command = ZALTETIXCommandType.RPT;
					break;
				case "BYE":
					Command = ZALTETIXCommandType.BYE;
					break;
				case "SQL":
					Command = ZALTETIXCommandType.SQL;
					break;
				case "URG":
					Command = ZALTETIXCommandType.URG;
					break;
				default:
					Command = ZALTETIXCommandType.VER;
					break;

			}

			if (data.Length > 4)
				Data = Encoding.ASCII.GetString(data,4,(data.Length - 4));
			else
				Data = "";
		}

		/// <summary>
		/// Array to send via tcp.
		/// </summary>
		/// <returns>Command bytes.</returns>
		public byte[] ToArray()
		{
			return Encoding.ASCII.GetBytes(this.Command.ToString()+"\t"+this.Data);
		}

		#region Methods create raw commands

		public static string InsertRequest(MonitorRequest Request)
		{
			return ZALTETIXCommandType.INS.ToString() + "\t" + Request.ToString();
		}

		public static string UpdateRequest(MonitorRequest Request)
		{
			return ZALTETIXCommandType.UPD.ToString() + "\t" + Request.ToString();
		}

		public static string DeleteRequest(int RequestID)
		{
			return ZALTETIXCommandType.DEL.ToString() + "\t" + RequestID.ToString();
		}

		public static string InsertRule(MonitorRule Rule)
		{
			return ZALTETIXCommandType.INR.ToString() + "\t" + Rule.ToString();
		}

		public static string UpdateRule(MonitorRule Rule)
		{
			return ZALTETIXCommandType.UPR.ToString() + "\t" + Rule.ToString();
		}

		public static string DeleteRule(int RuleID)
		{
			return ZALTETIXCommandType.DER.ToString() + "\t" + RuleID.ToString();
		}

		public static string UpdateRulesGMT(int newGMT,string RequestIDs)
		{
			return ZALTETIXCommandType.URG.ToString() + "\t" + newGMT.ToString()+"\t"+RequestIDs;
		}

		#endregion
	}
}
