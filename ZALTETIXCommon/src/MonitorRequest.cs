using System;
using BRAREREL.Tools;
using System.Data.SqlClient;

namespace ZALTETIX.Common
{
	/// <summary>
	/// Class using to transmit requests.
	/// </summary>
	public class MonitorRequest
	{
		public int			ID				= 0;								// Request ID (primary key)
		public DateTime		Modified		= DateTime.MinValue;				// Last modification date
		public DateTime		Closed			= DateTime.MaxValue;				// Close date (when exceed this date, request is removed from Server automatically)
		public MonitorProtocol	Protocol		= MonitorProtocol.HTTP;	// Monitoring protocol
		public string		URL				= "";								// URL to monitor.
		public int			Port			= 0;								// IP port 
		public string		UserName		= "";								// User name for auth (if needed)
		public string		Password		= "";								// User password for auth (if needed)
		public bool			UsePassive		= true;								// Passive or active mode (if FTP)
		public string		HashCode		= "";								// unique identifier for URL.
		public bool			CheckContent	= false;							// true - check content, false - check URL only.
		public bool			AlertOnChange	= true;								// true - Alert when changed, false - alert when removed or added
		public bool			IsActive		= false;							// Must be activated ?
		public int			ErrorCount		= 0;								// Count of errors on last test
		public bool			Loaded			= false;							// Is alert loaded from Server ?
		public string		ServerList		= "";								// Server list
		public string		Name			= "";								// Monitor name
		public int			UserID			= 0;
		public string		ContentStartTag	= "";								// Content start tag
		public string		ContentEndTag	= "";								// Content end tag
		public string		Hoster			= "";								// Hoster of this URL

		private const int	ELEMENT_COUNT	= 13;
		
		#region Methods Text file serializer
		/// <summary>
		/// Clear this object
		/// </summary>
		public void Clear()
		{
			ID				= 0;								// Request ID (primary key)
			Modified		= DateTime.MinValue;				// Last modification date
			Closed			= DateTime.MaxValue;				// Close date (when exceed this date, request is removed from Server automatically)
			Protocol		= MonitorProtocol.HTTP;	// Monitoring protocol
			URL				= "";								// URL to monitor.
			Port			= 0;								// IP port. 
			UserName		= "";								// User name for auth (if needed)
			Password		= "";								// User password for auth (if needed)
			UsePassive		= true;								// Passive or active mode (if FTP)
			HashCode		= "";								// unique identifier for URL.
			CheckContent	= false;							// true - check content, false - check URL only.
			AlertOnChange	= true;								// true - Alert when changed, false - alert when removed or added
			IsActive		= false;							// Must be activated ?
			ErrorCount		= 0;								// Count of errors on last test
			Loaded			= false;							// Is alert loaded from Server ?
			ServerList		= "";								// Server list
			UserID			= 0;
			Name			= "";								// Monitor name
			ContentStartTag = "";								// Content start tag
			ContentEndTag	= "";								// Content end tag
			Hoster			= "";								// Hoster of this URL
		}

		/// <summary>
		/// Returns contents in string format.
		/// </summary>
		/// <returns>Contents in string format.</returns>
		public override string ToString()
		{
			return string.Format(
				"{0}\t{1}\t{2}\t{3}\t{4}\t{5}\t{6}\t{7}\t{8}\t{9}\t{10}\t{11}\t{12}",
				ID,
				Converters.ToDateStringIndependet(TimeZone.CurrentTimeZone.ToUniversalTime(this.Modified)),
				Converters.ToDateStringIndependet(TimeZone.CurrentTimeZone.ToUniversalTime(this.Closed)),
				(int)Protocol,
				URL,
				Port,
				UserName,
				Password,
				UsePassive ? 1:0,
				HashCode,
				CheckContent ? 1:0,
				AlertOnChange ? 1:0,
				IsActive ? 1:0);
		}


		/// <summary>
		/// parse data from string into this object.
		/// </summary>
		/// <param name="data">string to parse.</param>
		/// <returns>True on success, False on failure</returns>
		public bool Parse(string data)
		{
			string[] parts = data.Split('\t');

			Clear();
			
			if (parts.Length != ELEMENT_COUNT)
				return false;

			try
			{
				int index = 0;
				ID				= Converters.ToInt(		parts[index++]);
				Modified		= TimeZone.CurrentTimeZone.ToLocalTime(Converters.ToDateIndependet(parts[index++]));			// Last modification date
				Closed			= TimeZone.CurrentTimeZone.ToLocalTime(Converters.ToDateIndependet(parts[index++]));			// Close date (when exceed this date, request is removed from Server automatically)
				Protocol		= (MonitorProtocol)Converters.ToInt(parts[index++]);					// Monitoring protocol
				URL				=					parts[index++];		// URL to monitor.
				Port			= Converters.ToInt(		parts[index++]);	// IP port. 
				UserName		=					parts[index++];		//User name for auth (if needed)
				Password		=					parts[index++];		// User password for auth (if needed)
				UsePassive		= Converters.ToInt(parts[index++]) == 0?false:true;		// Passive or active mode (if FTP)
				HashCode		=					parts[index++];		// unique identifier for URL.
				CheckContent	= Converters.ToInt(parts[index++]) == 0?false:true;		// true - check content, false - check URL only.
				AlertOnChange	= Converters.ToInt(parts[index++]) == 0?false:true;		// true - Alert when changed, false - alert when removed or added
				IsActive		= Converters.ToInt(parts[index++]) == 0?false:true;		// Must be activated ?
			}
			catch 
			{
				return false;
			}

			return true;
		}
		#endregion

		#region MonitorDB - SQLServer
		/// <summary>
		/// Does the request with given ID exist in MonitorDB.
		/// </summary>
		/// <param name="id">Request ID.</param>
		/// <returns>true - exist, false - not exists.</returns>
		public bool ExistInDB(int id,SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand("SELECT ID FROM MonitorRequests WHERE ID ="+id,connection);
			return cmd.ExecuteScalar() != null;
		}


		/// <summary>
		/// Delete from MonitorDB
		/// </summary>
		/// <param name="id">Request ID</param>
		/// <returns>True on success, False on failure.</returns>
		public bool DeleteFromDB(int id,SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand("DELETE FROM MonitorRequests WHERE ID="+id,connection); 
			
			if (cmd.ExecuteNonQuery() > 0)
			{
				Clear();
				return true;
			}

			return false;
		}

		#endregion

		#region ServerDB - SQLServer
		/// <summary>
		/// Loading alert data (from Server database)
		/// </summary>
		public bool LoadFromServerDB(int id,SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand();
			bool retVal = false;

			cmd.Connection = connection;
			cmd.CommandType = System.Data.CommandType.Text; 
			cmd.CommandText = "SELECT dtModified, dtClosed, Protocol, URL, Port, UserName, Password, UsePassive, HashCode, CheckContent, AlertOnChange, IsActive, ServerList, UserID, Name, ContentStartTag, ContentEndTag, Hoster FROM MonitorRequests WHERE ID ="+id;

			SqlDataReader reader = cmd.ExecuteReader();
			
			try
			{
				if (reader.Read())
				{
					int index = 0;

					Clear();
					ID				= id;
					Modified		= Converters.ToDate(reader[index++]);					// Last modification date
					Closed			= Converters.ToDate(reader[index++]);					// Close date (when exceed this date, request is removed from Server automatically)
					Protocol		= (MonitorProtocol)Converters.ToInt(reader[index++]);	// Monitoring protocol
					URL				= Converters.ToString(reader[index++]);					// URL to monitor.
					Port			= Converters.ToInt(reader[index++]);						// IP port. 
					UserName		= Converters.ToString(reader[index++]);					// User name for auth (if needed)
					Password		= Converters.ToString(reader[index++]);					// User password for auth (if needed)
					UsePassive		= Converters.ToBool(reader[index++]);					// Passive or active mode (if FTP)
					HashCode		= Converters.ToString(reader[index++]);					// unique identifier for URL.
					CheckContent	= Converters.ToBool(reader[index++]);					// true - check content, false - check URL only.
					AlertOnChange	= Converters.ToBool(reader[index++]);					// true - Alert when changed, false - alert when removed or added
					IsActive		= Converters.ToBool(reader[index++]);					// Must be activated ?
					ServerList		= Converters.ToString(reader[index++]);					// Server list
					UserID			= Converters.ToInt(reader[index++]);
					Name			= Converters.ToString(reader[index++]);					// Monitor name
					ContentStartTag = Converters.ToString(reader[index++]);					// Content start tag
					ContentEndTag	= Converters.ToString(reader[index++]);					// Content end tag
					Hoster			= Converters.ToString(reader[index++]);					// Hoster of this URL

					retVal = true;
				}
			}
			finally
			{
				reader.Close();
			}

			return retVal;
		}


		/// <summary>
		/// Insert alert into database
		/// </summary>
		/// <returns>true - success, false - failure</returns>
		public bool InsertServerDB(SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand();

			cmd.Connection = connection;
			cmd.CommandType = System.Data.CommandType.Text; 
			cmd.CommandText = "INSERT INTO MonitorRequests(dtModified, dtClosed, Protocol, URL, Port, UserName, Password, UsePassive, HashCode, CheckContent, AlertOnChange, IsActive, ServerList, UserID, Name, ContentStartTag, ContentEndTag, Hoster) VALUES(@dtModified, @dtClosed, @Protocol, @URL, @Port, @UserName, @Password, @UsePassive, @HashCode, @CheckContent, @AlertOnChange, @IsActive, @ServerList, @UserID, @Name, @ContentStartTag, @ContentEndTag, @Hoster);SELECT CAST(scope_identity() AS int)";
			cmd.Parameters.Add(new SqlParameter("@dtModified"		, this.Modified));
			cmd.Parameters.Add(new SqlParameter("@dtClosed"			, this.Closed));
			cmd.Parameters.Add(new SqlParameter("@Protocol"			, (int)this.Protocol));
			cmd.Parameters.Add(new SqlParameter("@URL"				, this.URL));
			cmd.Parameters.Add(new SqlParameter("@Port"				, this.Port));
			cmd.Parameters.Add(new SqlParameter("@UserName"			, this.UserName));
			cmd.Parameters.Add(new SqlParameter("@Password"			, this.Password));
			cmd.Parameters.Add(new SqlParameter("@UsePassive"		, this.UsePassive));
			cmd.Parameters.Add(new SqlParameter("@HashCode"			, this.HashCode));
			cmd.Parameters.Add(new SqlParameter("@CheckContent"		, this.CheckContent ? 1:0));
			cmd.Parameters.Add(new SqlParameter("@AlertOnChange"	, this.AlertOnChange ? 1:0));
			cmd.Parameters.Add(new SqlParameter("@IsActive"			, this.IsActive ? 1:0 ));
			cmd.Parameters.Add(new SqlParameter("@ServerList"		, this.ServerList ));
			cmd.Parameters.Add(new SqlParameter("@UserID"			, this.UserID ));
			cmd.Parameters.Add(new SqlParameter("@Name"				, this.Name ));
			cmd.Parameters.Add(new SqlParameter("@ContentStartTag"	, this.ContentStartTag ));
			cmd.Parameters.Add(new SqlParameter("@ContentEndTag"	, this.ContentEndTag ));
			cmd.Parameters.Add(new SqlParameter("@Hoster"			, this.Hoster ));

			ID = Converters.ToInt(cmd.ExecuteScalar());
			
			return ID > 0;
		}


		/// <summary>
		/// Update alert in database
		/// </summary>
		/// <returns>true - success, false - failure</returns>
		public bool UpdateServerDB(SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand();

			cmd.Connection = connection;
			cmd.CommandType = System.Data.CommandType.Text; 
			cmd.CommandText = "UPDATE MonitorRequests " + 
				"SET dtModified=@dtModified, dtClosed=@dtClosed, Protocol=@Protocol," +
				"URL=@URL, Port=@Port, UserName=@UserName, Password=@Password, UsePassive=@UsePassive, HashCode=@HashCode," +
				"CheckContent=@CheckContent, AlertOnChange=@AlertOnChange, IsActive=@IsActive, ServerList=@ServerList," +
				"UserID=@UserID, Name=@Name, ContentStartTag=@ContentStartTag, ContentEndTag=@ContentEndTag, Hoster=@Hoster " +
				"WHERE ID="+this.ID;

			cmd.Parameters.Add(new SqlParameter("@dtModified"		, this.Modified));
			cmd.Parameters.Add(new SqlParameter("@dtClosed"			, this.Closed));
			cmd.Parameters.Add(new SqlParameter("@Protocol"			, (int)this.Protocol));
			cmd.Parameters.Add(new SqlParameter("@URL"				, this.URL));
			cmd.Parameters.Add(new SqlParameter("@Port"				, this.Port));
			cmd.Parameters.Add(new SqlParameter("@UserName"			, this.UserName));
			cmd.Parameters.Add(new SqlParameter("@Password"			, this.Password));
			cmd.Parameters.Add(new SqlParameter("@UsePassive"		, this.UsePassive));
			cmd.Parameters.Add(new SqlParameter("@HashCode"			, this.HashCode));
			cmd.Parameters.Add(new SqlParameter("@CheckContent"		, this.CheckContent ? 1:0));
			cmd.Parameters.Add(new SqlParameter("@AlertOnChange"	, this.AlertOnChange ? 1:0));
			cmd.Parameters.Add(new SqlParameter("@IsActive"			, this.IsActive ? 1:0 ));
			cmd.Parameters.Add(new SqlParameter("@ServerList"		, this.ServerList ));
			cmd.Parameters.Add(new SqlParameter("@UserID"			, this.UserID ));
			cmd.Parameters.Add(new SqlParameter("@Name"				, this.Name ));
			cmd.Parameters.Add(new SqlParameter("@ContentStartTag"	, this.ContentStartTag ));
			cmd.Parameters.Add(new SqlParameter("@ContentEndTag"	, this.ContentEndTag ));
			cmd.Parameters.Add(new SqlParameter("@Hoster"			, this.Hoster ));

			return cmd.ExecuteNonQuery() > 0;
		}


		/// <summary>
		/// Save request into database ( insert/update )
		/// </summary>
		/// <returns>true - success, false - failure</returns>
		public bool SaveServerDB(SqlConnection connection)
		{
			if (ExistInDB(this.ID, connection))
				return UpdateServerDB(connection);
			else
				return InsertServerDB(connection);
		}
		#endregion

		#region MonitorDB - SQLServer
		/// <summary>
		/// Loading alert data (from Monitor database)
		/// </summary>
		public bool LoadFromMonitorDB(int id,SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand();
			bool retVal = false;

			cmd.Connection = connection;
			cmd.CommandType = System.Data.CommandType.Text; 
			cmd.CommandText = "SELECT dtModified, dtClosed, Protocol, URL, Port, UserName, Password, UsePassive, HashCode, CheckContent, AlertOnChange, IsActive, ErrorCount FROM MonitorRequests WHERE ID ="+id;

			SqlDataReader reader = cmd.ExecuteReader();
			
			try
			{
				if (reader.Read())
				{
					int index = 0;

					Clear();
					ID				= id;
					Modified		= Converters.ToDate(reader[index++]);					// Last modification date
					Closed			= Converters.ToDate(reader[index++]);					// Close date (when exceed this date, request is removed from Server automatically)
					Protocol		= (MonitorProtocol)Converters.ToInt(reader[index++]);	// Monitoring protocol
					URL				= Converters.ToString(reader[index++]);					// URL to monitor.
					Port			= Converters.ToInt(reader[index++]);						// IP port. 
					UserName		= Converters.ToString(reader[index++]);					// User name for auth (if needed)
					Password		= Converters.ToString(reader[index++]);					// User password for auth (if needed)
					UsePassive		= Converters.ToBool(reader[index++]);					// Passive or active mode (if FTP)
					HashCode		= Converters.ToString(reader[index++]);					// unique identifier for URL.
					CheckContent	= Converters.ToBool(reader[index++]);					// true - check content, false - check URL only.
					AlertOnChange	= Converters.ToBool(reader[index++]);					// true - Alert when changed, false - alert when removed or added
					IsActive		= Converters.ToBool(reader[index++]);					// Must be activated ?
					ErrorCount		= Converters.ToInt(reader[index++]);						// Count of errors on last test

					retVal = true;
				}
			}
			finally
			{
				reader.Close();
			}

			return retVal;
		}


		/// <summary>
		/// Insert alert into database
		/// </summary>
		/// <returns>true - success, false - failure</returns>
		public bool InsertMonitorDB(SqlConnection connection)
		{
			try
			{
				SqlCommand cmd = new SqlCommand();

				cmd.Connection = connection;
				cmd.CommandType = System.Data.CommandType.Text; 
				cmd.CommandText = "INSERT INTO MonitorRequests(ID,dtModified, dtClosed, Protocol, URL, Port, UserName, Password, UsePassive, HashCode, CheckContent, AlertOnChange, IsActive) VALUES(@ID,@dtModified, @dtClosed, @Protocol, @URL, @Port, @UserName, @Password, @UsePassive, @HashCode, @CheckContent, @AlertOnChange, @IsActive)";
				cmd.Parameters.Add(new SqlParameter("@ID"				, this.ID));
				cmd.Parameters.Add(new SqlParameter("@dtModified"		, this.Modified));
				cmd.Parameters.Add(new SqlParameter("@dtClosed"			, this.Closed));
				cmd.Parameters.Add(new SqlParameter("@Protocol"			, (int)this.Protocol));
				cmd.Parameters.Add(new SqlParameter("@URL"				, this.URL));
				cmd.Parameters.Add(new SqlParameter("@Port"				, this.Port));
				cmd.Parameters.Add(new SqlParameter("@UserName"			, this.UserName));
				cmd.Parameters.Add(new SqlParameter("@Password"			, this.Password));
				cmd.Parameters.Add(new SqlParameter("@UsePassive"		, this.UsePassive));
				cmd.Parameters.Add(new SqlParameter("@HashCode"			, this.HashCode));
				cmd.Parameters.Add(new SqlParameter("@CheckContent"		, this.CheckContent ? 1:0));
				cmd.Parameters.Add(new SqlParameter("@AlertOnChange"	, this.AlertOnChange ? 1:0));
				cmd.Parameters.Add(new SqlParameter("@IsActive"			, this.IsActive ? 1:0 ));
				cmd.ExecuteNonQuery();

				return true;
			}
			catch ( Exception exc ) 
			{
				LogFile.Write("InsertRequest : "+exc.Message);
				return false;
			}
		}


		/// <summary>
		/// Update alert in database
		/// </summary>
		/// <returns>true - success, false - failure</returns>
		public bool UpdateMonitorDB(SqlConnection connection)
		{
			try
			{
				SqlCommand cmd = new SqlCommand();

				cmd.Connection = connection;
				cmd.CommandType = System.Data.CommandType.Text; 
				cmd.CommandText = "UPDATE MonitorRequests " + 
					"SET dtModified=@dtModified, dtClosed=@dtClosed, Protocol=@Protocol," +
					"URL=@URL, Port=@Port, UserName=@UserName, Password=@Password, UsePassive=@UsePassive, HashCode=@HashCode," +
					"CheckContent=@CheckContent, AlertOnChange=@AlertOnChange, IsActive=@IsActive, ErrorCount = @ErrorCount " +
					"WHERE ID="+this.ID;

				cmd.Parameters.Add(new SqlParameter("@dtModified"		, this.Modified));
				cmd.Parameters.Add(new SqlParameter("@dtClosed"			, this.Closed));
				cmd.Parameters.Add(new SqlParameter("@Protocol"			, (int)this.Protocol));
				cmd.Parameters.Add(new SqlParameter("@URL"				, this.URL));
				cmd.Parameters.Add(new SqlParameter("@Port"				, this.Port));
				cmd.Parameters.Add(new SqlParameter("@UserName"			, this.UserName));
				cmd.Parameters.Add(new SqlParameter("@Password"			, this.Password));
				cmd.Parameters.Add(new SqlParameter("@UsePassive"		, this.UsePassive));
				cmd.Parameters.Add(new SqlParameter("@HashCode"			, this.HashCode));
				cmd.Parameters.Add(new SqlParameter("@CheckContent"		, this.CheckContent ? 1:0));
				cmd.Parameters.Add(new SqlParameter("@AlertOnChange"	, this.AlertOnChange ? 1:0));
				cmd.Parameters.Add(new SqlParameter("@IsActive"			, this.IsActive ? 1:0 ));
				cmd.Parameters.Add(new SqlParameter("@ErrorCount"		, this.ErrorCount ));
				cmd.ExecuteNonQuery();

				return true;
			}
			catch ( Exception exc ) 
			{
				LogFile.Write("UpdateRequest : "+exc.Message);
				return false;
			}
		}


		/// <summary>
		/// Save request into database ( insert/update )
		/// </summary>
		/// <returns>true - success, false - failure</returns>
		public bool SaveMonitorDB(SqlConnection connection)
		{
			if (ExistInDB(this.ID, connection))
				return UpdateMonitorDB(connection);
			else
				return InsertMonitorDB(connection);
		}

		#endregion
	}
}
