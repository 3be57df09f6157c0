/*
 * Holds the outcome of one check and converts it to and from one tab-separated line of twelve
 * fields. ToString writes the fields in a fixed order, and Parse reads them back by position in
 * that same order, so the two must change together. ID, ContentType, Content and GMT are not part
 * of the line, so after Parse they keep their cleared values.
 */
using System;
using BRAREREL.Tools;

namespace ZALTETIX.Common {
	/// <summary>
	/// Result of a single monitoring check.
	/// </summary>
	public class MonitorResponse {
		/// <summary>
		/// Number of fields in the text line; Parse rejects any line that splits into a different
		/// number of tab-separated parts.
		/// </summary>
		private const int ELEMENT_COUNT = 12;

		public long ID;
		public int MonitorID;
		public int RuleID;
		public int RequestID;
		public DateTime Created = DateTime.Now;
		public int ReplyTime;
		public int LoadTime;
		public bool IsChanged;
		public int ContentSize;
		public string ContentType = string.Empty;
		public byte[] Content = new byte[0];
		public string HashCode = string.Empty;
		/// <summary>
		/// A new or cleared response reports ERROR until a check sets another status.
		/// </summary>
		public StatusCode StatusCode = StatusCode.ERROR;
		public string StatusDescription = string.Empty;
		public string AlertError = string.Empty;
		public int GMT;

		public void Clear() {
			ID = 0L;
			MonitorID = 0;
			RuleID = 0;
			RequestID = 0;
			Created = DateTime.Now;
			ReplyTime = 0;
			LoadTime = 0;
			IsChanged = false;
			ContentSize = 0;
			ContentType = string.Empty;
			Content = new byte[0];
			HashCode = string.Empty;
			StatusCode = StatusCode.ERROR;
			StatusDescription = string.Empty;
			AlertError = string.Empty;
			GMT = 0;
		}

		public override string ToString() {
			string format = "{0}\t{1}\t{2}\t{3}\t{4}\t{5}\t{6}\t{7}\t{8}\t{9}\t{10}\t{11}";
			object[] values = new object[ELEMENT_COUNT];
			values[0] = MonitorID;
			values[1] = RequestID;
			values[2] = RuleID;
			// Created is converted from local time to UTC and then shifted by GMT hours. For
			// example, local 10:00 at UTC+2 with GMT 3 is written as 11:00. Parse stores this text
			// as read, without undoing the shift.
			values[3] = Converters.ToDateStringIndependet(TimeZone.CurrentTimeZone.ToUniversalTime(Created).AddHours(GMT));
			values[4] = ReplyTime;
			values[5] = LoadTime;
			values[6] = ContentSize;
			values[7] = HashCode;
			values[8] = IsChanged ? 1 : 0;
			values[9] = (int)StatusCode;
			values[10] = StatusDescription;
			values[11] = AlertError;
			return string.Format(format, values);
		}

		/// <summary>
		/// Reads the response from a tab separated line.
		/// </summary>
		public bool Parse(string data) {
			string[] parts = data.Split('\t');
			// Clear runs before the length check, so a rejected line still resets every field; if
			// a conversion throws later, the fields read before it keep their new values.
			Clear();
			if (parts.Length != ELEMENT_COUNT)
				return false;
			try {
				int index = 0;
				MonitorID = Converters.ToInt(parts[index++]);
				RequestID = Converters.ToInt(parts[index++]);
				RuleID = Converters.ToInt(parts[index++]);
				Created = Converters.ToDateIndependet(parts[index++]);
				ReplyTime = Converters.ToInt(parts[index++]);
				LoadTime = Converters.ToInt(parts[index++]);
				ContentSize = Converters.ToInt(parts[index++]);
				HashCode = parts[index++];
				IsChanged = Converters.ToInt(parts[index++]) != 0;
				StatusCode = (StatusCode)Converters.ToInt(parts[index++]);
				StatusDescription = parts[index++];
				AlertError = parts[index++];
			} catch {
				return false;
			}
			return true;
		}
	}
}
