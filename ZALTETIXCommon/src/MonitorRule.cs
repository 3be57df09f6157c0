/*
 * Holds one rule's active time window, weekdays, check period and alert contacts, and computes
 * when its next check is due. It moves between a nine-field tab-separated line (ToString and
 * Parse), a server table that carries every column, and a monitor table that carries only the
 * schedule columns. Both tables are named MonitorRules and reached through the connection passed
 * in. Each Save method first asks ExistInDB whether the row is present, then updates or inserts.
 * getNextRequestTime steps through the window in CheckPeriod-minute slots and, outside the window,
 * falls back to getNearestStartTime.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using BRAREREL.Tools;
using WeekDay = ZALTETIX.Common.WeekDays;

namespace ZALTETIX.Common {
	/// <summary>
	/// Schedule and alert settings of a single monitoring rule.
	/// </summary>
	public class MonitorRule {
		private const int ELEMENT_COUNT = 9;

		public int ID;
		public int RequestID;
		public TimeSpan StartTime = TimeSpan.Zero;
		public TimeSpan EndTime = TimeSpan.Zero;
		public int GMT;
		/// <summary>
		/// Bit mask of days; a day counts as active when its WeekDay value shares a set bit with
		/// this mask.
		/// </summary>
		public int WeekDays;
		public int CheckPeriod;
		public int SendAfter;
		public DateTime dtNextCheck = DateTime.Now;
		public string TextDown = string.Empty;
		public string TextUp = string.Empty;
		public int AlertType;
		public string Email = string.Empty;
		public string SMS = string.Empty;
		public string Name = string.Empty;
		public string PhoneCallNumber = string.Empty;
		public string ICQ = string.Empty;
		public string AIM = string.Empty;
		public string MSN = string.Empty;
		public string Yahoo = string.Empty;
		public string Jabber = string.Empty;
		public bool IsActive;

		public void Clear() {
			ID = 0;
			RequestID = 0;
			StartTime = TimeSpan.Zero;
			EndTime = TimeSpan.Zero;
			GMT = 0;
			WeekDays = 0;
			CheckPeriod = 0;
			SendAfter = 0;
			dtNextCheck = DateTime.Now;
			TextDown = string.Empty;
			TextUp = string.Empty;
			AlertType = 0;
			Email = string.Empty;
			SMS = string.Empty;
			Name = string.Empty;
			PhoneCallNumber = string.Empty;
			ICQ = string.Empty;
			AIM = string.Empty;
			MSN = string.Empty;
			Yahoo = string.Empty;
			Jabber = string.Empty;
			IsActive = false;
		}

		public override string ToString() {
			string format = "{0}\t{1}\t{2}\t{3}\t{4}\t{5}\t{6}\t{7}\t{8}";
			object[] values = new object[ELEMENT_COUNT];
			values[0] = ID;
			values[1] = RequestID;
			// Only the time of day matters here: it is written as today's date plus StartTime, and
			// Parse keeps only the TimeOfDay of what it reads.
			values[2] = Converters.ToDateStringIndependet(DateTime.Now.Date.Add(StartTime));
			values[3] = Converters.ToDateStringIndependet(DateTime.Now.Date.Add(EndTime));
			values[4] = GMT;
			values[5] = WeekDays;
			values[6] = CheckPeriod;
			values[7] = SendAfter;
			values[8] = IsActive ? "1" : "0";
			return string.Format(format, values);
		}

		/// <summary>
		/// Reads the rule from a tab separated line.
		/// </summary>
		public bool Parse(string data) {
			string[] parts = data.Split('\t');
			// Clear runs first, so a line with the wrong field count leaves the rule reset. Fields
			// after SendAfter, such as dtNextCheck and the alert texts, are never filled from a
			// line.
			Clear();
			if (parts.Length != ELEMENT_COUNT)
				return false;
			try {
				int index = 0;
				ID = Converters.ToInt(parts[index++]);
				RequestID = Converters.ToInt(parts[index++]);
				StartTime = Converters.ToDateIndependet(parts[index++]).TimeOfDay;
				EndTime = Converters.ToDateIndependet(parts[index++]).TimeOfDay;
				GMT = Converters.ToInt(parts[index++]);
				WeekDays = Converters.ToInt(parts[index++]);
				CheckPeriod = Converters.ToInt(parts[index++]);
				SendAfter = Converters.ToInt(parts[index++]);
				// Any positive value means active; zero or a negative value means inactive.
				IsActive = Converters.ToInt(parts[index++]) > 0;
			} catch {
				return false;
			}
			return true;
		}

		public static int AllDays() {
			// 127 is 1111111 in binary, with the low seven bits set.
			return 127;
		}

		private static WeekDay WeekdayToWeekdaysEnum(DayOfWeek day) {
			switch (day) {
				case DayOfWeek.Monday:
					return WeekDay.Monday;
				case DayOfWeek.Tuesday:
					return WeekDay.Tuesday;
				case DayOfWeek.Wednesday:
					return WeekDay.Wednesday;
				case DayOfWeek.Thursday:
					return WeekDay.Thursday;
				case DayOfWeek.Friday:
					return WeekDay.Friday;
				case DayOfWeek.Sunday:
					return WeekDay.Sunday;
				// Saturday is the only DayOfWeek not listed above, so the default case maps it.
				default:
					return WeekDay.Saturday;
			}
		}

		private bool isActive(DateTime dt) {
			// Both ends of the window are inclusive, and the test never wraps past midnight, so a
			// rule whose EndTime is earlier than its StartTime is never active.
			return isActiveDay(dt) && (dt.TimeOfDay >= StartTime && dt.TimeOfDay <= EndTime);
		}

		private bool isActiveDay(DateTime dt) {
			return ((int)WeekdayToWeekdaysEnum(dt.DayOfWeek) & WeekDays) > 0;
		}

		/// <summary>
		/// Returns the time of the next check after the given time.
		/// </summary>
		public DateTime getNextRequestTime(DateTime dt) {
			if (isActive(dt)) {
				DateTime start = new DateTime(dt.Year, dt.Month, dt.Day).Add(StartTime);
				// Rounds up to the next slot boundary counted from StartTime. With StartTime
				// 08:00, CheckPeriod 15 and dt 08:37, 37/15 truncates to 2, plus one gives 3
				// slots, so the result is 08:45. A dt exactly on a boundary moves to the following
				// slot. The result is not compared with EndTime, so it can fall after the window.
				return start.AddMinutes(((long)((dt.TimeOfDay - StartTime).TotalMinutes / CheckPeriod) + 1L) * CheckPeriod);
			}
			return getNearestStartTime(dt);
		}

		private DateTime getNearestStartTime(DateTime dt) {
			int days = 0;
			// If today is an active day and StartTime has not yet come, today's start is returned;
			// otherwise the date is stepped forward one day at a time until an active day is
			// found.
			if (!isActiveDay(dt) || dt.TimeOfDay >= StartTime) {
				do {
					dt = dt.AddDays(1d);
					days++;
					// After seven steps every weekday has been tried, so a mask with no matching
					// day, for example WeekDays 0, yields DateTime.MaxValue.
					if (days > 7)
						return DateTime.MaxValue;
				} while (!isActiveDay(dt));
			}
			// The seconds of StartTime are dropped. For a Monday-only rule starting 08:00 and dt
			// Monday 19:00, seven steps lead to the next Monday at 08:00.
			return new DateTime(dt.Year, dt.Month, dt.Day, StartTime.Hours, StartTime.Minutes, 0);
		}

		public bool ExistInDB(int id, SqlConnection connection) {
			SqlCommand command = new SqlCommand("SELECT ID FROM MonitorRules WHERE ID = @ID", connection);
			command.Parameters.Add(new SqlParameter("@ID", id));
			// ExecuteScalar returns null when no row matches, so a non-null result means the ID
			// exists.
			return command.ExecuteScalar() != null;
		}

		public bool DeleteFromDB(int id, SqlConnection connection) {
			SqlCommand command = new SqlCommand("DELETE FROM MonitorRules WHERE ID = @ID", connection);
			command.Parameters.Add(new SqlParameter("@ID", id));
			// The object is cleared only when a row was actually deleted; the id argument, not the
			// ID field, selects the row.
			if (command.ExecuteNonQuery() > 0) {
				Clear();
				return true;
			}
			return false;
		}

		public bool LoadFromServerDB(int id, SqlConnection connection) {
			SqlCommand command = new SqlCommand();
			bool loaded = false;
			command.Connection = connection;
			command.CommandType = CommandType.Text;
			command.CommandText = "SELECT RequestID, StartTime, EndTime, GMT, WeekDays, CheckPeriod, SendAfter, dtNextCheck, TextDown, TextUp, AlertType, Email, SMS, Name, PhoneCallNumber, IsActive FROM MonitorRules WHERE ID = @ID";
			command.Parameters.Add(new SqlParameter("@ID", id));
			SqlDataReader reader = command.ExecuteReader();
			try {
				// ID and the other fields are set only when a row is found; with no row, every
				// field keeps its previous value and false is returned.
				if (reader.Read()) {
					int index = 0;
					ID = id;
					// Columns are read by position, so this order must match the SELECT list
					// above.
					RequestID = Converters.ToInt(reader[index++]);
					StartTime = Converters.ToDate(reader[index++]).TimeOfDay;
					EndTime = Converters.ToDate(reader[index++]).TimeOfDay;
					GMT = Converters.ToInt(reader[index++]);
					WeekDays = Converters.ToInt(reader[index++]);
					CheckPeriod = Converters.ToInt(reader[index++]);
					SendAfter = Converters.ToInt(reader[index++]);
					dtNextCheck = Converters.ToDate(reader[index++]);
					TextDown = Converters.ToString(reader[index++]);
					TextUp = Converters.ToString(reader[index++]);
					AlertType = Converters.ToInt(reader[index++]);
					Email = Converters.ToString(reader[index++]);
					SMS = Converters.ToString(reader[index++]);
					Name = Converters.ToString(reader[index++]);
					PhoneCallNumber = Converters.ToString(reader[index++]);
					IsActive = Converters.ToBool(reader[index++]);
					loaded = true;
				}
			} finally {
				// The reader is closed before returning, even after a failed read, as the
				// connection cannot run another command while it is open.
				reader.Close();
			}
			return loaded;
		}

		public bool InsertServerDB(SqlConnection connection) {
			SqlCommand command = new SqlCommand();
			command.Connection = connection;
			command.CommandType = CommandType.Text;
			// ID is left out of the column list and taken from scope_identity, so the database
			// assigns it and the current ID value is replaced.
			command.CommandText = "INSERT INTO MonitorRules(RequestID, StartTime, EndTime, GMT, WeekDays, CheckPeriod, SendAfter, dtNextCheck, TextDown, TextUp, AlertType, Email, SMS, Name, PhoneCallNumber, IsActive) VALUES(@RequestID, @StartTime, @EndTime, @GMT, @WeekDays, @CheckPeriod, @SendAfter, @dtNextCheck, @TextDown, @TextUp, @AlertType, @Email, @SMS, @Name, @PhoneCallNumber, @IsActive);SELECT CAST(scope_identity() AS int)";
			AddServerParameters(command);
			ID = Converters.ToInt(command.ExecuteScalar());
			return ID > 0;
		}

		public bool UpdateServerDB(SqlConnection connection) {
			SqlCommand command = new SqlCommand();
			command.Connection = connection;
			command.CommandType = CommandType.Text;
			command.CommandText = "UPDATE MonitorRules SET RequestID=@RequestID, StartTime=@StartTime, EndTime=@EndTime, GMT=@GMT, WeekDays=@WeekDays, CheckPeriod=@CheckPeriod, SendAfter=@SendAfter, dtNextCheck=@dtNextCheck, TextDown=@TextDown, TextUp=@TextUp, AlertType=@AlertType, Email=@Email, SMS=@SMS, Name=@Name, PhoneCallNumber=@PhoneCallNumber, IsActive=@IsActive WHERE ID=@ID";
			AddServerParameters(command);
			command.Parameters.Add(new SqlParameter("@ID", ID));
			// True only when a row with the current ID was changed.
			return command.ExecuteNonQuery() > 0;
		}

		private void AddServerParameters(SqlCommand command) {
			command.Parameters.Add(new SqlParameter("@RequestID", RequestID));
			// The time columns get today's date plus the stored time of day; loading keeps only
			// TimeOfDay, so the date part is lost on read back.
			command.Parameters.Add(new SqlParameter("@StartTime", DateTime.Now.Date.Add(StartTime)));
			command.Parameters.Add(new SqlParameter("@EndTime", DateTime.Now.Date.Add(EndTime)));
			command.Parameters.Add(new SqlParameter("@GMT", GMT));
			command.Parameters.Add(new SqlParameter("@WeekDays", WeekDays));
			command.Parameters.Add(new SqlParameter("@CheckPeriod", CheckPeriod));
			command.Parameters.Add(new SqlParameter("@SendAfter", SendAfter));
			command.Parameters.Add(new SqlParameter("@dtNextCheck", dtNextCheck));
			command.Parameters.Add(new SqlParameter("@TextDown", TextDown));
			command.Parameters.Add(new SqlParameter("@TextUp", TextUp));
			command.Parameters.Add(new SqlParameter("@AlertType", AlertType));
			command.Parameters.Add(new SqlParameter("@Email", Email));
			command.Parameters.Add(new SqlParameter("@SMS", SMS));
			command.Parameters.Add(new SqlParameter("@Name", Name));
			command.Parameters.Add(new SqlParameter("@PhoneCallNumber", PhoneCallNumber));
			command.Parameters.Add(new SqlParameter("@IsActive", IsActive ? 1 : 0));
		}

		public bool SaveServerDB(SqlConnection connection) {
			// Because InsertServerDB lets the database assign the ID, saving a rule whose ID is
			// not in the table creates a row under a new ID and writes that ID back into the
			// field.
			if (ExistInDB(ID, connection))
				return UpdateServerDB(connection);
			return InsertServerDB(connection);
		}

		public bool LoadFromMonitorDB(int id, SqlConnection connection) {
			SqlCommand command = new SqlCommand();
			bool loaded = false;
			command.Connection = connection;
			command.CommandType = CommandType.Text;
			// Reads only the schedule columns; the alert texts and contact fields keep whatever
			// values the object already holds.
			command.CommandText = "SELECT RequestID, StartTime, EndTime, GMT, WeekDays, CheckPeriod, SendAfter, dtNextCheck, IsActive FROM MonitorRules WHERE ID = @ID";
			command.Parameters.Add(new SqlParameter("@ID", id));
			SqlDataReader reader = command.ExecuteReader();
			try {
				if (reader.Read()) {
					int index = 0;
					ID = id;
					RequestID = Converters.ToInt(reader[index++]);
					StartTime = Converters.ToDate(reader[index++]).TimeOfDay;
					EndTime = Converters.ToDate(reader[index++]).TimeOfDay;
					GMT = Converters.ToInt(reader[index++]);
					WeekDays = Converters.ToInt(reader[index++]);
					CheckPeriod = Converters.ToInt(reader[index++]);
					SendAfter = Converters.ToInt(reader[index++]);
					dtNextCheck = Converters.ToDate(reader[index++]);
					IsActive = Converters.ToBool(reader[index++]);
					loaded = true;
				}
			} finally {
				reader.Close();
			}
			return loaded;
		}

		public bool InsertMonitorDB(SqlConnection connection) {
			try {
				SqlCommand command = new SqlCommand();
				command.Connection = connection;
				command.CommandType = CommandType.Text;
				// Unlike the server insert, ID is written explicitly, so the row keeps the ID
				// already held in the object. The trailing SELECT is not read, because the command
				// runs through ExecuteNonQuery.
				command.CommandText = "INSERT INTO MonitorRules(ID,RequestID, StartTime, EndTime, GMT, WeekDays, CheckPeriod, SendAfter, dtNextCheck, IsActive) VALUES(@ID,@RequestID, @StartTime, @EndTime, @GMT, @WeekDays, @CheckPeriod, @SendAfter, @dtNextCheck, @IsActive);SELECT @@IDENTITY";
				command.Parameters.Add(new SqlParameter("@ID", ID));
				command.Parameters.Add(new SqlParameter("@RequestID", RequestID));
				command.Parameters.Add(new SqlParameter("@StartTime", DateTime.Now.Date.Add(StartTime)));
				command.Parameters.Add(new SqlParameter("@EndTime", DateTime.Now.Date.Add(EndTime)));
				// Parameters are matched by name, so listing them in a different order from the
				// columns has no effect.
				command.Parameters.Add(new SqlParameter("@WeekDays", WeekDays));
				command.Parameters.Add(new SqlParameter("@GMT", GMT));
				command.Parameters.Add(new SqlParameter("@CheckPeriod", CheckPeriod));
				command.Parameters.Add(new SqlParameter("@SendAfter", SendAfter));
				command.Parameters.Add(new SqlParameter("@dtNextCheck", dtNextCheck));
				command.Parameters.Add(new SqlParameter("@IsActive", IsActive ? 1 : 0));
				// Returns true whenever the command runs without an exception; any exception is
				// logged and turned into false.
				command.ExecuteNonQuery();
				return true;
			} catch (Exception ex) {
				LogFile.Write("InsertRule : " + ex.Message);
				return false;
			}
		}

		public bool UpdateMonitorDB(SqlConnection connection) {
			try {
				SqlCommand command = new SqlCommand();
				command.Connection = connection;
				command.CommandType = CommandType.Text;
				command.CommandText = "UPDATE MonitorRules SET RequestID=@RequestID, StartTime=@StartTime, EndTime=@EndTime, GMT=@GMT, WeekDays=@WeekDays, CheckPeriod=@CheckPeriod, SendAfter=@SendAfter, dtNextCheck=@dtNextCheck, IsActive=@IsActive WHERE ID=@ID";
				command.Parameters.Add(new SqlParameter("@RequestID", RequestID));
				command.Parameters.Add(new SqlParameter("@StartTime", DateTime.Now.Date.Add(StartTime)));
				command.Parameters.Add(new SqlParameter("@EndTime", DateTime.Now.Date.Add(EndTime)));
				command.Parameters.Add(new SqlParameter("@GMT", GMT));
				command.Parameters.Add(new SqlParameter("@WeekDays", WeekDays));
				command.Parameters.Add(new SqlParameter("@CheckPeriod", CheckPeriod));
				command.Parameters.Add(new SqlParameter("@SendAfter", SendAfter));
				command.Parameters.Add(new SqlParameter("@dtNextCheck", dtNextCheck));
				command.Parameters.Add(new SqlParameter("@IsActive", IsActive ? 1 : 0));
				command.Parameters.Add(new SqlParameter("@ID", ID));
				// The affected row count is ignored, so this returns true even when no row has the
				// given ID.
				command.ExecuteNonQuery();
				return true;
			} catch (Exception ex) {
				LogFile.Write("UpdateRule : " + ex.Message);
				return false;
			}
		}

		public bool SaveMonitorDB(SqlConnection connection) {
			// ExistInDB queries MonitorRules on this same connection, so the check and the write
			// use the same table.
			if (ExistInDB(ID, connection))
				return UpdateMonitorDB(connection);
			return InsertMonitorDB(connection);
		}
	}
}
