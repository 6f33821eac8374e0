/*
 * Wraps each stored-procedure call of the application-blocking feature in its own Firebird
 * connection, which is opened for that call and closed again in a finally block. Scalar methods
 * pass the procedure's result back as short or int, or turn it into a bool by comparing it with
 * zero. The list methods fill a caller's ListView with one item per row: the program name as text,
 * the description as a subitem and the program id in Tag. applyBlockedList reads those Tag ids
 * back and calls insertBlockedList once per item, so its ListView must hold items loaded by
 * getEXEs or getBlockedEXEList. Every failure is written to the error log with its HResult,
 * message and stack trace and then rethrown, so callers still receive the exception.
 */
using System;
using System.Data;
using System.Windows.Forms;
using FirebirdSql.Data.FirebirdClient;


namespace BrowseControl.cls
{
/// <summary>
/// Holds no connection or other state between calls; the only field is the insert limit, so one
/// instance can serve any number of calls in any order.
/// </summary>
public class appBlocker
{

	/// <summary>
	/// Caps how many successful inserts applyBlockedList makes in one call. For example, with 250
	/// items that all insert successfully, 200 are saved, and the loop stops at the 201st item and
	/// reports false.
	/// </summary>
	private int m_cEXECOUNT = 200;

	 /// <summary>
	 /// Unlike the other methods, hands back an open reader over the GET_EXE_CATEGORY rows instead
	 /// of closing it here. Because of CommandBehavior.CloseConnection, the connection stays open
	 /// until the caller closes the reader, so the caller owns that cleanup.
	 /// </summary>
	 public FbDataReader getCategory()
	 {
		 FbConnection cn = null;
		 FbCommand cm = null;
		 FbDataReader dr = null;

		 try
		 {

			 cn = new FbConnection(conn.bConnection.connectionString);
			 cn.Open();
			 cm = new FbCommand("GET_EXE_CATEGORY",cn);
			 cm.CommandType = CommandType.StoredProcedure;
			 dr = (FbDataReader)cm.ExecuteReader(CommandBehavior.CloseConnection);

			 return dr;

		 }
		 catch(Exception er)
		 {

			 // On failure, any reader that was created is closed before the connection, so nothing
			 // is left holding the connection.
			 if (dr != null)
			 {
				 if(dr.IsClosed == false)
					 dr.Close();
				 dr = null;
			 }

			 cn.Close();
			 cn.Dispose();
			 if (cm != null) cm.Dispose();

			 cn = null;
			 cm = null;

			 comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			 throw er;

		 }
		 finally
		 {
			 cm = null;
		 }
	 }

	 /// <summary>
	 /// Returns the ADD_EXE_CATEGORY scalar as a short. Convert.ToInt16 turns a null result into 0
	 /// and throws OverflowException for values outside -32768 to 32767.
	 /// </summary>
	 public short addCategory(string strCategory)
	 {

		 FbConnection cn = null;
		 FbCommand cm = null;
		 FbParameter paraCategory = new FbParameter("@EXE_CATEGORY", FbDbType.VarChar,100);
		 short retVal;
		 try 
		 {
			 cn = new FbConnection(conn.bConnection.connectionString);
			 cn.Open();
			 cm = new FbCommand("ADD_EXE_CATEGORY", cn);
			 cm.CommandType = CommandType.StoredProcedure;
			 cm.Parameters.Add(paraCategory);
			 // The value can be set after the parameter is added, because parameter values are
			 // read only when the command runs.
			 paraCategory.Value = strCategory;
			 retVal = Convert.ToInt16(cm.ExecuteScalar());
		}
	catch(Exception er) 
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}

	finally 
		{
			cn.Close();
			cn.Dispose();
			if (cm != null) cm.Dispose();
			cn = null;
			cm = null;
			paraCategory = null;
			cn = null;
		}
		return retVal;
	}


	/// <summary>
	/// Returns the EXE_COUNT scalar for the given group as an int. A null result converts to 0.
	/// </summary>
	public int getEXEcount(int intGroup)
	{

		FbConnection cn = null;
		FbCommand cm = null;
		FbParameter paraGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);
		int intReturn;

		try
		{

			cn = new FbConnection(conn.bConnection.connectionString);
			cn.Open();
			cm = new FbCommand("EXE_COUNT", cn);
			cm.Parameters.Add(paraGroup);
			paraGroup.Value = intGroup;
			cm.CommandType = CommandType.StoredProcedure;
			intReturn = Convert.ToInt32(cm.ExecuteScalar());


		}
		catch (Exception er)
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}
		finally
		{
			cn.Close();
			cn.Dispose();
			if (cm != null) cm.Dispose();
			cn = null;
			cm = null;
			paraGroup = null;

		}
		return intReturn;
	}

	 /// <summary>
	 /// Returns true only when DELETE_EXE_CATEGORY yields a value above zero. Zero or a negative
	 /// value returns false without an exception, so callers must check the result.
	 /// </summary>
	 public bool deleteCategory(int intCategory)
	 {
		 bool m_bReturn = false;
		 FbConnection cn = null;
		 FbCommand cm =null;
		 FbParameter paraCategoryID = new FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer);
		 int intCat;

		 try
		 {
			 cn = new FbConnection(conn.bConnection.connectionString);
			 cn.Open();
			 cm = new FbCommand("DELETE_EXE_CATEGORY",cn);
			 cm.CommandType = CommandType.StoredProcedure;
			 cm.Parameters.Add(paraCategoryID);
			 paraCategoryID.Value = intCategory;
			 intCat = Convert.ToInt32(cm.ExecuteScalar());

			 if (intCat > 0)
				 m_bReturn = true;
		 }
		 catch (Exception er)
		 {
			 comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			 throw er;
		 }
		 finally
		 {

			 cn.Close();
			 cn.Dispose();
			 if (cm != null) cm.Dispose();
			 cn = null;
			 cm = null;
			 paraCategoryID = null;
		 }
		 return m_bReturn;

	 }

	 /// <summary>
	 /// Sends both the category id and its new name, and passes the procedure's scalar through as a
	 /// short, with the same conversion rules as addCategory.
	 /// </summary>
	 public short updateCategory(int intCat, string strCategory)
	 {
		 FbConnection cn = null;
		 FbCommand cm = null;
		 FbParameter paraCat = new FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer);
		 FbParameter paraCatName = new FbParameter("@EXE_CATEGORY", FbDbType.VarChar, 100);
		 short retVal;

		 try
		 {
			 cn = new FbConnection(conn.bConnection.connectionString);
			 cn.Open();
			 cm = new FbCommand("UPDATE_EXE_CATEGORY_TABLE", cn);
			 cm.CommandType = CommandType.StoredProcedure;
			 cm.Parameters.Add(paraCat);
			 cm.Parameters.Add(paraCatName);
			 paraCat.Value = intCat;
			 paraCatName.Value = strCategory;
			 retVal = Convert.ToInt16(cm.ExecuteScalar());
		 }
		 catch (Exception er)
		 {
			 comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			 throw er;
		 }

		 finally
		 {
			 cn.Close();
			 cn.Dispose();
			 if (cm != null) cm.Dispose();
			 cn = null;
			 cm = null;
			 paraCat = null;
			 paraCatName = null;
		 }
		 return retVal;
	 }

	/// <summary>
	/// Returns the GET_ENABLE_APP scalar for a group as an int. The return inside try still runs
	/// the finally block first, so the connection is closed before the value reaches the caller.
	/// </summary>
	public int getAppBlockerState(int intGroupValue)
	{
		FbParameter paraGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);
		int intVal;
		FbConnection cn = null;
		FbCommand cm = null;

		try
		{
			cn = new FbConnection(conn.bConnection.connectionString);
			cn.Open();
			cm = new FbCommand("GET_ENABLE_APP",cn);
			cm.CommandType = CommandType.StoredProcedure;
			cm.Parameters.Add(paraGroup);
			paraGroup.Value = intGroupValue;
			intVal = Convert.ToInt32(cm.ExecuteScalar());
			return intVal;

		}
		catch (Exception er)
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}
		finally
		{
			cn.Close();
			cn.Dispose();
			if (cm != null) cm.Dispose();
			cn = null;
			paraGroup = null;
			cm = null;
		}
	}

	 public void UpdateAppBlockerState(int intGroupTag,int intSchedulerType)
	 {

		 FbConnection cn = null;
		 FbCommand cm = null;
		 FbParameter paraGroup = new FbParameter("@GROUP_ID",FbDbType.Integer);
		 FbParameter paraEnableAppVal = new FbParameter("@ENABLE_APP", FbDbType.SmallInt);
		 try
		 {

			 cn = new FbConnection(conn.bConnection.connectionString);
			 cn.Open();
			 cm = new FbCommand("UPDATE_APP",cn);
			 cm.CommandType = CommandType.StoredProcedure;
			 cm.Parameters.Add(paraGroup);
			 cm.Parameters.Add(paraEnableAppVal);
			 paraGroup.Value = intGroupTag;
			 paraEnableAppVal.Value = intSchedulerType;
			 cm.ExecuteNonQuery();

		 }
		 catch(Exception er)
		 {

			 comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			 throw er;
		 }
		 finally
		 {
			 cn.Close();
			 cn.Dispose();
			 if (cm != null) cm.Dispose();
			 cn = null;
			 paraGroup = null;
			 paraEnableAppVal = null;
			 cm = null;

		 }
	 }

	/// <summary>
	/// Appends the SP_GET_EXE_TABLE rows for a group and category to lvwEXE without clearing it
	/// first, so the caller must clear the list to avoid duplicates. Items use image index 0.
	/// </summary>
	public void getEXEs(ListView lvwEXE, int intGroupTag, int intCat)
	{

		FbConnection cn = null;
		FbCommand cm = null;
		FbDataReader dr = null;
		ListViewItem Itm;
		FbParameter paraGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);
		FbParameter paraCat = new FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer);

		try
		{

			cn = new FbConnection(conn.bConnection.connectionString);
			cn.Open();
			cm = new FbCommand("SP_GET_EXE_TABLE",cn);
			cm.CommandType = CommandType.StoredProcedure;
			cm.Parameters.Add(paraGroup);
			cm.Parameters.Add(paraCat);
			paraGroup.Value = intGroupTag;
			paraCat.Value = intCat;
			dr = (FbDataReader)cm.ExecuteReader(CommandBehavior.CloseConnection);

			while(dr.Read())
			{
				Itm = lvwEXE.Items.Add(dr["EXE"].ToString(),0);
				Itm.SubItems.Add(dr["EXEDESC"].ToString());
				// Stores the id as an int. applyBlockedList later converts Tag with
				// Convert.ToInt32, which accepts both this int and the raw object stored by
				// getBlockedEXEList.
				Itm.Tag = Convert.ToInt32(dr["EXE_ID"]);
			}

			// Closing the reader also closes the connection because of CloseConnection. Setting it
			// to null stops the finally block from closing it a second time.
			dr.Close();
			dr = null;
			// Sorting runs once, after all rows are added, and follows whatever Sorting order the
			// ListView is set to.
			lvwEXE.Sort();


		}
		catch(Exception er)
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}
		finally
		{
			// Runs only when an exception stopped the read loop before the reader was closed.
			if (dr != null)
			{
				if(dr.IsClosed == false)
					dr.Close();
				dr = null;
			}

			cn.Dispose();
			if (cm != null) cm.Dispose();

			cn = null;
			cm = null;
			paraGroup = null;
			paraCat = null;

		}
	}

	/// <summary>
	/// Loads the SP_GET_GROUP_EXE rows for a group and category into listEXE, using image index 1
	/// instead of the 0 used by getEXEs. Like getEXEs, it appends without clearing.
	/// </summary>
	public void getBlockedEXEList(ListView listEXE, int intGroupTag, int intCat)
	{
		FbConnection cn = null;
		FbCommand cm = null;
		ListViewItem Itm;
		FbDataReader dr = null;
		FbParameter paraGroup = new FbParameter("@GROUP_ID",FbDbType.Integer);
		FbParameter paraCat = new FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer);

		try
		{

			cn = new FbConnection(conn.bConnection.connectionString);
			cn.Open();
			cm = new FbCommand("SP_GET_GROUP_EXE", cn);

			cm.CommandType = CommandType.StoredProcedure;
			cm.Parameters.Add(paraGroup);
			cm.Parameters.Add(paraCat);
			paraGroup.Value = intGroupTag;
			paraCat.Value = intCat;
			dr = (FbDataReader)cm.ExecuteReader(CommandBehavior.CloseConnection);

			while(dr.Read())
			{
				Itm = listEXE.Items.Add(dr["EXE"].ToString(),1);
				Itm.SubItems.Add(dr["EXEDESC"].ToString());
				// Keeps the column value as a boxed object rather than converting it to int here.
				Itm.Tag = dr["EXE_ID"];
			}

			dr.Close();
			dr = null;
			listEXE.Sort();
		}
		catch(Exception er)
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}
		finally
		{
			if (dr != null)
			{
				if(dr.IsClosed == false)
					dr.Close();
				dr = null;
			}

			cn.Close();
			cn.Dispose();
			cn = null;
			if (cm != null) cm.Dispose();
			cm = null;
			paraCat = null;
			paraGroup = null;


		}
	}

	/// <summary>
	/// Adds a program with its description under a category and returns the SP_INSERT_EXE_TABLE
	/// scalar as an int. A null result converts to 0.
	/// </summary>
	public int insertEXE(string strEXE,string strDESC,int intCat)
	{

		FbConnection cn = null;
		FbCommand cm=null;
		FbParameter paraEXE,paraDesc,paraCat;

		try
		{

			cn = new FbConnection(conn.bConnection.connectionString);
			cn.Open();
			cm = new FbCommand("SP_INSERT_EXE_TABLE",cn);
			cm.CommandType = CommandType.StoredProcedure;
			paraCat = new FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer);
			paraEXE = new FbParameter("@EXE", FbDbType.VarChar, 100);
			paraDesc = new FbParameter("@EXEDESC", FbDbType.VarChar, 100);

			cm.Parameters.Add(paraCat);
			cm.Parameters.Add(paraEXE);
			cm.Parameters.Add(paraDesc);
			paraCat.Value = intCat;
			paraEXE.Value = strEXE;
			paraDesc.Value = strDESC;
			return Convert.ToInt32(cm.ExecuteScalar());	
		}
		catch(Exception er)
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}
		finally
		{
			cn.Close();
			cn.Dispose();
			if (cm != null) cm.Dispose();
			paraCat = null;
			cm = null;
			paraEXE = null;
			paraDesc = null;
			strDESC = null;
			strEXE = null;
			cn = null;
		}

	}


	 public bool removeEXE(int intEXEID)
	 {

		 bool m_bDelete = false;
		 FbConnection cn = null;
		 FbCommand cm = null;
		 FbParameter paraEXEID = new FbParameter("@EXE_ID", FbDbType.Integer);
		 FbParameter paraReturnValue = new FbParameter("@RET_VAL", FbDbType.Integer);

		 try
		 {

			cn = new FbConnection(conn.bConnection.connectionString);
			cn.Open();
			cm = new FbCommand("DELETE_EXE_TABLE",cn);
			cm.CommandType = CommandType.StoredProcedure;
			paraReturnValue.Direction = ParameterDirection.Output;
			cm.Parameters.Add(paraEXEID);
			cm.Parameters.Add(paraReturnValue);
			paraEXEID.Value = intEXEID;

			int intDelete = Convert.ToInt32(cm.ExecuteScalar());

			if (intDelete >= 1)
				m_bDelete = true;

		}
		catch(Exception er)
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}
		finally
		{
			cn.Close();
			cn.Dispose();
			if (cm != null) cm.Dispose();
			paraEXEID = null;
			paraReturnValue = null;
			cn = null;
			cm = null;


		}
		return m_bDelete;
	}

	/// <summary>
	/// Runs DELETE_ALL_EXE for the group and category, then inserts the ids in lvwBlockedList's Tag
	/// values one at a time through insertBlockedList, up to m_cEXECOUNT successful inserts.
	/// Returns false only when that limit is reached while items remain.
	/// </summary>
	public bool applyBlockedList(ListView lvwBlockedList, int intGroupIdVal, int IntCat)
	{
		FbConnection cn = null;
		bool Success = true;
		FbCommand cm=null;

			FbParameter paraGroup= new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter paraCat = new FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer);
			FbParameter paraReturnValue = new FbParameter("@RET_VAL", FbDbType.Integer);
			FbParameter paraEXE = new FbParameter("@EXE",FbDbType.VarChar,100);

			int EXEBlockedCount = 0;

		try
		{
			cn = new FbConnection(conn.bConnection.connectionString);
			cn.Open();
			cm = new FbCommand("DELETE_ALL_EXE",cn);
			cm.CommandType = CommandType.StoredProcedure;

			paraReturnValue.Direction = ParameterDirection.Output;

			cm.Parameters.Add(paraGroup);
			cm.Parameters.Add(paraCat);
			cm.Parameters.Add(paraReturnValue);

			paraGroup.Value = intGroupIdVal;
			paraCat.Value = IntCat;

			cm.ExecuteNonQuery();
			// Inserts happen only when @RET_VAL comes back as 1. Any other value skips them, yet
			// Success stays true. The (int) cast unboxes, so a null or non-Int32 output throws
			// InvalidCastException.
			if ((int)paraReturnValue.Value == 1 )
			{

				// Each insertBlockedList call opens its own connection, separate from the one this
				// method holds open.
				foreach(ListViewItem Itm in lvwBlockedList.Items)
				{
					// Only successful inserts are counted, so items whose insert returns false do
					// not use up the limit.
					if (EXEBlockedCount < m_cEXECOUNT)
					{
						if (insertBlockedList(Convert.ToInt32(Itm.Tag),intGroupIdVal) == true)
							EXEBlockedCount++; // count the no of exes inserted successfully..
					}
					else
					{
						// If exactly 200 items all succeed, the loop ends normally and this branch
						// is never reached. A 201st item is needed to report false.
						Success = false;
						break;
					}
				}
			}


		}
		catch(Exception er)
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}

		finally
		{
			cn.Close();
			cn.Dispose();
			if (cm != null) cm.Dispose();
			cn = null;
			paraGroup = null;
			paraCat = null;
			paraReturnValue = null;
			paraEXE = null;
			cm = null;

		}
		return Success;
	}

/// <summary>
/// Links one program id to a group through INSERT_GROUP_EXE and returns true when the scalar is
/// above zero. It is public, so it can be called on its own outside applyBlockedList.
/// </summary>
public bool insertBlockedList(int intEXEID,int intGroupIdval)
{

	bool m_bSuccess = false;
	FbCommand cm = null;
	FbConnection cn = null;
	int intValue;
	FbParameter paraGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);
	FbParameter paraEXE = new FbParameter("@EXE_ID", FbDbType.Integer);

	try
	{
			 
		 cn = new FbConnection(conn.bConnection.connectionString);
		 cn.Open();
		 cm = new FbCommand("INSERT_GROUP_EXE",cn);
		 cm.CommandType = CommandType.StoredProcedure;
		 cm.Parameters.Add(paraGroup);
		 cm.Parameters.Add(paraEXE);
		 paraGroup.Value = intGroupIdval;
		 paraEXE.Value = intEXEID;
		 intValue = Convert.ToInt32(cm.ExecuteScalar());

		 if (intValue > 0)
			 m_bSuccess = true;
	}
	catch(Exception er)
	{
		comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
		throw er;
	}
	finally
	{
		cn.Close();
		cn.Dispose();
		if (cm != null) cm.Dispose();
		cm = null;
		cn = null;
		paraEXE = null;
		paraGroup = null;
	}
	return m_bSuccess;

}

	/// <summary>
	/// Moves a program to a category using the program's name and the category's name, not their
	/// ids. Returns true when CHANGE_EXE_CATEGORY yields a value above zero.
	/// </summary>
	public bool ChangeAppCategory(string strAppName,string strCategory)
	{

		bool m_bSuccess = false;

		FbConnection cn = null;
		FbCommand cm = null;

		FbParameter paraApp= new FbParameter("@EXE", FbDbType.VarChar, 100);
		FbParameter paraCat = new FbParameter("@EXE_CATEGORY", FbDbType.VarChar, 100);
		int intConfirm;

		try
		{

			cn = new FbConnection(conn.bConnection.connectionString);
			cn.Open();
			cm = new FbCommand("CHANGE_EXE_CATEGORY",cn);
			cm.CommandType = CommandType.StoredProcedure;
			cm.Parameters.Add(paraApp);
			cm.Parameters.Add(paraCat);
			paraApp.Value = strAppName;
			paraCat.Value = strCategory;

			intConfirm = Convert.ToInt32(cm.ExecuteScalar());

			if (intConfirm > 0)
				m_bSuccess = true;
		}

		catch(Exception er)
		{
			comn.clsLogToFile.WriteFile(er.HResult + ": " + er.Message + Environment.NewLine + er.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			throw er;
		}
		finally
		{
			cn.Close();
			cn.Dispose();
			cn = null;
			if (cm != null) cm.Dispose();
			cm = null;
			paraCat = null;
			paraApp = null;
		}

		return m_bSuccess;
	}

}

}
