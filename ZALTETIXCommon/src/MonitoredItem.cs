/*
 * Runs one monitoring check as a work item and decides whether its result needs an alert. The
 * constructor copies the request and rule settings into Request and Rule. Perform picks a protocol
 * checker by Request.Protocol, stores its result in Response, then hands it to PerformResponse.
 * The error count and last content hash are kept on Request, so they carry into the next Perform
 * call on the same item. Sending alerts and saving both go through the OperationSet given to the
 * constructor.
 */
using System;
using System.Collections.Generic;
using BlackHen.Threading;

namespace ZALTETIX.Common
{
	#region OperationSet

	public interface OperationSet
	{
		/// <summary>
		/// Called last in PerformResponse; its return value becomes PerformResponse's result.
		/// </summary>
		int SaveResponse(MonitoredItem itm);

		/// <summary>
		/// The returned string is stored in Response.AlertError.
		/// </summary>
		string SendAlert(MonitoredItem itm);

		List<MonitoredItem> GetMonitoredItems();
	}

	#endregion

	#region Enums

	public enum MonitorProtocol { HTTP, HTTPS, FTP, POP3, SMTP, CUSTOM, PING, DNS, LENGHT }
	// Add here all of the possible notification methods - OR included as many will be selected.
	// Allow for only 31 notification methods.
	[Flags]
	public enum NotificationType { EMAIL = 1, SMS = 2, PHONE_CALL = 4, POPUP_WINDOW = 8,
									ICQ=16, AIM=32, MSN=64, JABBER=128, YAHOO=256 }
	/// <summary>
	/// Each day is its own bit, so any set of days fits in one value, e.g. Monday|Friday is 34.
	/// </summary>
	[Flags]
	public enum WeekDays {	Sunday=1, Monday=2, Tuesday=4, Wednesday=8,
									Thursday=16, Friday=32, Saturday=64}

	public enum StatusCode { OK, ALERT_ERROR, ERROR, SEND_ALERT_CHANGE, SEND_ALERT_ERROR,
									SEND_ERROR, SERVICE_RESTORED }

	#endregion

	public class MonitoredItem : WorkItem
	{
		public MonitorRequest Request = new MonitorRequest();
		public MonitorRule Rule = new MonitorRule();
		public MonitorResponse Response = new MonitorResponse();

		private OperationSet operation;

		public MonitoredItem(OperationSet Operation,
			int RequestID,MonitorProtocol Protocol,string URL,int Port,
			string UserName,string Password,bool UsePassive,string HashCode,
			bool CheckContent,bool AlertOnChanged,int errorCount,
			int ruleID,TimeSpan startTime,TimeSpan endTime,int gmt,
			int weekDays,int checkPeriod,int sendAfter)
		{
			operation = Operation;

			Request.ID = RequestID;
			Request.Protocol = Protocol;
			Request.URL = URL;
			Request.Port = Port;
			Request.UserName = UserName;
			Request.Password = Password;
			Request.UsePassive = UsePassive;
			Request.HashCode = HashCode;
			Request.CheckContent = CheckContent;
			Request.AlertOnChange = AlertOnChanged;
			Request.ErrorCount = errorCount;
			
			Rule.ID = ruleID; 
			Rule.StartTime = startTime;
			Rule.EndTime = endTime;
			Rule.GMT = gmt;
			Rule.WeekDays = weekDays;
			Rule.CheckPeriod = checkPeriod;
			Rule.SendAfter = sendAfter;
		}

		public override void Perform()
		{
			switch (Request.Protocol)
			{
				case MonitorProtocol.HTTP:
				case MonitorProtocol.HTTPS:
					Response = httpMonitor.Check(Request.URL,Request.UserName,
						Request.Password, Request.CheckContent);
					break;
				case MonitorProtocol.FTP:
					Response = ftpMonitor.Check(Request.URL, Request.UsePassive,
							Request.CheckContent, Request.UserName, Request.Password);
					break;
				case MonitorProtocol.SMTP:
					Response = lumisoft_SMTP.Check(Request.URL, Request.Port,
						Request.UserName,Request.Password);
					break;
				case MonitorProtocol.POP3:
					Response = pop3Monitor.Check(Request.URL, Request.Port,
						Request.UserName, Request.Password);
					break;
				case MonitorProtocol.CUSTOM:
					Response = customMonitor.Check(Request.URL, Request.Port);
					break;
				case MonitorProtocol.PING:
					Response = pingMonitor.Check(Request.URL);
					break;
				case MonitorProtocol.DNS:
					Response = lumisoft_DNS.Check(Request.URL);
					break;
				// Covers LENGHT and any other value; only the status and description of the
				// current Response are overwritten.
				default:
					Response.StatusCode = StatusCode.ERROR;
					Response.StatusDescription = "Invalid protocol.";
					break;
			}
			PerformResponse();
		}

		private int PerformResponse()
		{
			DateTime createTime = Response.Created;

			Response.RequestID = Request.ID;
			Response.RuleID = Rule.ID;

			if (Response.StatusCode == StatusCode.OK)
			{
				// Reaching SendAfter means an error alert was already due, so success is reported
				// as a restore; e.g. with SendAfter 3, after three ALERT_ERROR results the next OK
				// becomes SERVICE_RESTORED.
				if (Request.ErrorCount >= Rule.SendAfter)
				{
					Response.StatusCode = StatusCode.SERVICE_RESTORED;
					Response.StatusDescription = "Service has been restored.";
				}
				
				Request.ErrorCount = 0;
				
				// A restore is reported on its own; the content is compared on the next check.
				if (Request.CheckContent && Response.StatusCode == StatusCode.OK)
				{
					Response.IsChanged = (Response.HashCode != Request.HashCode);

					// This is the first check made, or the user has update the details
					if (Request.HashCode=="") 
					{
						Request.HashCode = Response.HashCode;
						Response.IsChanged = !Request.AlertOnChange;
					}

					if (Response.IsChanged)
					{
						if (Request.AlertOnChange)
						{
							Response.StatusCode = StatusCode.SEND_ALERT_CHANGE;
							Response.StatusDescription = "Content has been changed.";
						}
						else
						{
							Request.HashCode = Response.HashCode;
						}
					}
					else if (!Request.AlertOnChange)
					{
						// When AlertOnChange is off, the alert is for content staying the same.
						Response.StatusCode = StatusCode.SEND_ALERT_CHANGE;
						Response.StatusDescription = "Content has not been changed.";
					}
				}
			}
			else if (Response.StatusCode == StatusCode.ALERT_ERROR)
			{
				Request.ErrorCount++;
				// Equality, not >=, sends the error alert once per run of failures; with SendAfter
				// 3 only the third failure alerts.
				if (Request.ErrorCount == Rule.SendAfter)
					Response.StatusCode = StatusCode.SEND_ALERT_ERROR;
			}

			// Plain OK, ERROR and ALERT_ERROR below the threshold are saved without an alert.
			if (Response.StatusCode == StatusCode.SEND_ALERT_CHANGE ||
				Response.StatusCode == StatusCode.SEND_ALERT_ERROR ||
				Response.StatusCode == StatusCode.SEND_ERROR || 
				Response.StatusCode == StatusCode.SERVICE_RESTORED)
			{
				Response.AlertError = operation.SendAlert(this);
			}

			// The next check is worked out in the rule's own offset: creation time to UTC, plus
			// GMT hours, through getNextRequestTime, then back. E.g. GMT 2 turns 10:00 UTC into
			// 12:00 for the rule.
			Rule.dtNextCheck = TimeZone.CurrentTimeZone.ToUniversalTime(Response.Created);
			Rule.dtNextCheck = Rule.dtNextCheck.AddHours(Rule.GMT);
			Rule.dtNextCheck = Rule.getNextRequestTime(Rule.dtNextCheck);
			Rule.dtNextCheck = Rule.dtNextCheck.AddHours(Rule.GMT * -1);
			Rule.dtNextCheck = TimeZone.CurrentTimeZone.ToLocalTime(Rule.dtNextCheck);

			return operation.SaveResponse(this);
		}
	}
}
