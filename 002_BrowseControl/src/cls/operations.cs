/*
 * Reads and writes a user's operation permissions in a Firebird database through stored procedures
 * and shows them in Windows Forms controls. GetMainGroups fills a flat list, and GetTreeGroups
 * builds a group tree by calling GetOperationGroups recursively over one shared connection.
 * applyOperations saves the user's choices in a fixed order: it deletes the user's group rows,
 * reinserts one row per checked tree node through putTreeUserGroups, insertTreeUserGroups and
 * insertUserGroups, then writes a 32-character flag string through updateOperations.
 * allowOperation and allowedOperation test one character of that string. When the string is
 * missing and UserExists reports the user gone, they shut the application down using the shared
 * comn.config state.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using BrowseControl.conn;
using BrowseControl.comn;

using FirebirdSql.Data.FirebirdClient;
using System.Data;

namespace BrowseControl.cls
{
    //-------------------------------
    // Handle Bc operations
    //-------------------------------
    /// <summary>
    /// Summary description for clsOperations.
    /// </summary>
    public class operations
    {
        /// <summary>
        /// The class keeps no state. Every public method opens its own connection from
        /// conn.bConnection.connectionString, so one instance can serve any number of calls.
        /// </summary>
        public operations()
        {
        }

        /// <summary>
        /// BrowseControl: Gets main operation groups
        /// </summary>
        /// <param name="lvwGroups">Group ListView</param>
        /// <param name="UserId">Authorised user id</param>
        public void GetMainGroups(ref ListView lvwGroups, int UserId)
        {
            // Appends one item per row of GET_MAIN_GROUPS without clearing the list first, so
            // calling it twice on the same ListView shows every group twice.
            FbCommand cmdCommand = null;
            FbConnection cnCon = null;
            // The parameter is created and attached before its value is set. This works because
            // the value is read only when the command executes.
            FbParameter Param = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbDataReader rsData = null;
            ListViewItem lstItem = null;

            try
            {
                //* database connection
                cnCon = new FbConnection(conn.bConnection.connectionString);
                cnCon.Open();

                //* sql command
                cmdCommand = new FbCommand("GET_MAIN_GROUPS", cnCon);
                // The command text is the procedure name, so CommandType must be StoredProcedure
                // or the provider would run it as plain SQL.
                cmdCommand.CommandType = CommandType.StoredProcedure;
                cmdCommand.Parameters.Add(Param);

                //* add parameters
                Param.Value = UserId;

                //* execute
                rsData = cmdCommand.ExecuteReader(CommandBehavior.CloseConnection);

                //* check record list
                while (rsData.Read())
                {
                    //* add new item to list view
                    lstItem = new ListViewItem(rsData["GROUP_NAME"].ToString(), 0);
                    // The group id is stored in Tag as a string, while the tree nodes built by
                    // GetOperationGroups store it as an int.
                    lstItem.Tag = rsData["GROUP_ID"].ToString();
                    
                    // Any positive CHECKED value marks the group as assigned, and zero or a
                    // negative value leaves it unchecked. A DBNull in this column makes
                    // Convert.ToInt32 throw, which the catch below logs and rethrows.
                    if (Convert.ToInt32(rsData["CHECKED"]) > 0)
                    {
                        lstItem.Checked = true;
                    }
                    
                    lvwGroups.Items.Add(lstItem);
                }

                //* close data reader
                rsData.Close();
                // Because the reader was opened with CloseConnection, closing it here also closes
                // cnCon. The later Dispose call then only releases the object.
                rsData = null;
            }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
            finally
            {
                // The reader is still open at this point only when the read loop stopped on an
                // exception, so this branch closes it on that path.
                if (rsData != null)
                {
                    if(rsData.IsClosed == false)
                    {
                        rsData.Close();
                    }

                    rsData = null;
                }

                // The connection is disposed after the reader so that nothing is still reading
                // from it.
                cnCon.Dispose();
                if (cmdCommand != null) cmdCommand.Dispose();
                cmdCommand = null;
                Param = null;
                cnCon = null;
            }
        }

        /// <summary>
        /// BrowseControl: Loads BrowseControl tree
        /// </summary> 
        /// <param name="tvwGroups">Group TreeView</param>
        /// <param name="intParent">Parent Group</param>
        /// <param name="intUser">User Id</param>
        public void GetTreeGroups(ref TreeView tvwGroups, int intParent, int intUser)
        {
            // One connection is opened here and passed down every level of the recursion, so
            // loading the tree costs one connection however deep it is.
            FbConnection cnCon = null;
            FbDataReader rsData = null;

            try
            {
                // database connection
                cnCon = new FbConnection(conn.bConnection.connectionString);
                cnCon.Open();

                //* call recursive method, for each group get its subgroup, 
                //* and for subgroup get the subgroup and so on ....
                this.GetOperationGroups(ref tvwGroups, null, 0, intUser, cnCon);
                // After loading, TopNode is the first root group. Only that node is expanded; any
                // other roots stay collapsed.
                if (tvwGroups.TopNode != null)
                {
                    tvwGroups.TopNode.Expand();
                }

                // chiudo la connessione
                cnCon.Close();
             }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
            finally
            {
                if (rsData != null)
                {
                    if(rsData.IsClosed == false)
                    {
                        rsData.Close();
                    }

                    rsData = null;
                }

                // The connection is created and owned here, so it is disposed here rather than in
                // GetOperationGroups.
                cnCon.Dispose();
                cnCon = null;
            }
        }

        
        /// <summary>
        /// BrowseControl: Gets the authorised bosses, for each of them sets a node into the TreeView passed 
        /// </summary>
        /// <param name="tvwGroups">Group TreeView</param>
        /// <param name="tnNode">Tree Node</param>
        /// <param name="intParent">Parent Group</param>
        /// <param name="intUser">User Id</param>
        /// <param name="Con">DB Connection</param>
        public void GetOperationGroups(ref TreeView tvwGroups, TreeNode tnNode, int intParent, int intUser, FbConnection Con)
        {
            // Adds the groups whose parent is intParent, either under tnNode or, when tnNode is
            // null, as roots of the TreeView. It then recurses into each new node, using the
            // caller's open connection throughout.
            FbCommand cmdCommand = null;
            FbParameter pUserId = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbParameter pParent = new FbParameter("@PARENT", FbDbType.Integer);
            FbDataReader rsData = null;


            TreeNode tnGroupNode;
            int intGroupId = 0;

            try
            {
                //* sql command
                cmdCommand = new FbCommand("GET_OPERATION_GROUPS", Con );
                cmdCommand.CommandType = CommandType.StoredProcedure;
                cmdCommand.Parameters.Add(pUserId);
                cmdCommand.Parameters.Add(pParent);

                //* add parameters
                pUserId.Value = intUser;
                // GetTreeGroups passes 0 as the parent, so the procedure's answer for parent 0
                // becomes the root level of the tree.
                pParent.Value = intParent;

                //* execute
                rsData = cmdCommand.ExecuteReader();

                //* check record list
                while (rsData.Read())
                {
                    //* add new node
                    tnGroupNode = new TreeNode(rsData["GROUP_NAME"].ToString());

                    //* get group id
                    intGroupId = Convert.ToInt32(rsData["GROUP_ID"]);

                    // The id is kept in Tag as an int. insertTreeUserGroups and putTreeUserGroups
                    // read it back with Convert.ToInt32 when saving.
                    tnGroupNode.Tag = intGroupId;

                    //* set check if it has been checked
                    if (Convert.ToInt32(rsData["CHECKED"]) > 0)
                    {
                        // Only the stored state is applied to the node. A checked parent does not
                        // check its children, and an unchecked parent does not clear them.
                        tnGroupNode.Checked = true;
                    }

                    //* check if I have a parent node
                    if (tnNode == null)
                    {
                        //* no parent: root node
                        tnGroupNode.ImageIndex = 0;
                        // Root nodes use image 0 and child nodes use image 1 of the TreeView's
                        // ImageList.
                        tnGroupNode.SelectedImageIndex = 0;						
                        tvwGroups.Nodes.Add(tnGroupNode);
                    }
                    else
                    {
                        //* it has a parent
                        tnGroupNode.ImageIndex = 1;
                        tnGroupNode.SelectedImageIndex = 1;						
                        // The recursive call after this block runs while the current reader is
                        // still open, before the next row is read, so the tree is built depth
                        // first. Group parent links must not form a loop, or the recursion never
                        // ends.
                        tnNode.Nodes.Add(tnGroupNode);
                    }

                    //* get child nodes
                    this.GetOperationGroups(ref tvwGroups, tnGroupNode, intGroupId, intUser, Con);
                }

                //* close data reader
                rsData.Close();
                // The reader is closed here but the connection is left open, because the caller
                // and any outer levels of the recursion still use it.
                rsData = null;
            }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
            finally
            {
                if (rsData != null)
                {
                    if(rsData.IsClosed == false)
                    {
                        rsData.Close();
                    }

                    rsData = null;
                }

                // Only the command is disposed. The connection belongs to GetTreeGroups.
                cmdCommand.Dispose();
                cmdCommand = null;
                pUserId = null;
                pParent = null;
            }
        }


        /// <summary>
        /// BrowseControl: Gets a string of operations for the authorised user
        /// </summary>
        /// <param name="UserId">Authorised user id</param>
        /// <returns>String of operations</returns>
        public string getUserOperations(int UserId)
        {
            // Returns the flag string exactly as GET_OPERATIONS stores it, with one character per
            // operation index.
            FbCommand cmdCommand = null;
            FbConnection cnCon = null;
            FbParameter pOperationId = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            string strOperations = null;

            try
            {
                //* database connection
                cnCon = new FbConnection(conn.bConnection.connectionString);
                cnCon.Open();

                //* sql command
                cmdCommand = new FbCommand("GET_OPERATIONS", cnCon);
                cmdCommand.CommandType = CommandType.StoredProcedure ;
                // ExecuteScalar returns the first column of the first row. A DBNull value turns
                // into an empty string through ToString. If no row comes back, the null result
                // makes ToString throw, and the catch logs and rethrows that exception.
                cmdCommand.Parameters.Add(pOperationId );

                //* add parameters
                pOperationId.Value = UserId;

                //* execute
                strOperations = cmdCommand.ExecuteScalar().ToString();
            }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
            finally
            {
				cnCon.Close();
				cnCon.Dispose();
                if (cmdCommand != null) cmdCommand.Dispose();
				cnCon = null;
                cmdCommand = null;
                pOperationId = null;
            }

            // The string is returned only after the finally block has closed and disposed the
            // connection.
            return strOperations;
        }

        /// <summary>
        /// BrowseControl: Applies group operations to user
        /// </summary>  
        /// <param name="tvwGroup">Group TreeView</param>
        /// <param name="tvwOp">Operations TreeView</param>
        /// <param name="intUser">User Id</param>
        public void applyOperations(ref TreeView tvwGroup, TreeView tvwOp, int intUser)
        {
            // inizializzo una stringa da 32 caratteri
            string strOperations = "00000000000000000000000000000000";
            // The starting string holds 32 '0' characters, one per operation index 0 to 31, so
            // every operation not checked below is saved as denied.
            FbCommand cmdCommand = null;
            FbConnection cnCon = null;
            FbParameter pOperatorID = new FbParameter("@OPERATOR_ID", FbDbType.Integer);


            try
            {
                //* database connection
                cnCon = new FbConnection(conn.bConnection.connectionString);
                // This connection serves only the delete. The group inserts that follow each open
                // their own connection through insertUserGroups.
                cnCon.Open();

                //*** first clear user-group relationships
                //* sql command
                cmdCommand = new FbCommand("DELETE_OPERATOR_GROUP", cnCon );
                // The user's group rows are deleted before the tree is walked, so the checked
                // nodes replace the old assignments instead of being added to them. If a later
                // step throws, the delete and any inserts already done have run, but the flag
                // string is not updated.
                cmdCommand.CommandType = CommandType.StoredProcedure;
                cmdCommand.Parameters.Add(pOperatorID);

                //* add parameters
                pOperatorID.Value = intUser;

                //* execute
                cmdCommand.ExecuteNonQuery();

                //*********************

                this.putTreeUserGroups(tvwGroup, intUser);

                //* loop trough checked operations and check them
                //* in the operation string
                foreach (TreeNode tnItem in tvwOp.Nodes)
                {
                    // Only root nodes and their direct children are scanned. Checked nodes deeper
                    // in tvwOp set no flag.
                    if (tnItem.Checked == true)
                    {
                        //* set the checked flag
                        strOperations = strOperations.Remove(Convert.ToInt32(tnItem.Tag), 1);
                        // Remove followed by Insert replaces one character and keeps the length at
                        // 32. For example, Tag 5 turns character 5 into '1'. A tag of 32 or more
                        // makes Remove throw ArgumentOutOfRangeException.
                        strOperations = strOperations.Insert(Convert.ToInt32(tnItem.Tag), "1");
                    }

                    //* check subnodes
                    foreach (TreeNode tnSubItem in tnItem.Nodes)
                    {
                        if (tnSubItem.Checked == true)
                        {
                            //* set the checked flag
                            strOperations = strOperations.Remove(Convert.ToInt32(tnSubItem.Tag), 1);
                            // Child nodes set their flag in the same way, so a checked child
                            // counts even when its parent is unchecked.
                            strOperations = strOperations.Insert(Convert.ToInt32(tnSubItem.Tag), "1");
                        }
                    }
                }

                //* apply changes
                if (strOperations != "")
                {
                    // The string always keeps its 32 characters, so the update runs on every call,
                    // even when nothing is checked and every flag is '0'.
                    this.updateOperations(intUser, strOperations);
                }
            }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
            finally
            {
                // The connection is closed and disposed only here, after the delete, the inserts
                // and the update have all finished or failed.
                cnCon.Close();
                cnCon.Dispose();
                if (cmdCommand != null) cmdCommand.Dispose();
                cnCon = null;
                cmdCommand = null;
                pOperatorID = null;
            }
        }

        /// <summary>
        /// BrowseControl: Updates database with selected group in Tree View. Recursive method
        /// </summary> 
        /// <param name="tnNode">Tree Node</param>
        /// <param name="intUser">User Id</param>
        private void insertTreeUserGroups(TreeNode tnNode, int intUser)
        {
            // Saves the checked descendants of tnNode but not tnNode itself, which is why
            // putTreeUserGroups handles each root separately. Each checked node costs one
            // insertUserGroups call and one connection.
            try
            {
                //* loop trough nodes and search for checked nodes 
                foreach (TreeNode tnItem in tnNode.Nodes)
                {
                    //* get the node tag
                    if (tnItem.Checked == true)
                    {
                        // The Tag holds the int set by GetOperationGroups, and Convert.ToInt32
                        // turns it back into the group id.
                        this.insertUserGroups(intUser, Convert.ToInt32(tnItem.Tag));
                    }

                    //* get if child nodes are checked
                    this.insertTreeUserGroups(tnItem, intUser);
                }
            }
            catch (Exception ex)
            {
                //*******************
                //* Logfile
                //*******************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
        }

        /// <summary>
        /// BrowseControl: Used to update database with selected group in Tree View
        /// </summary> 
        /// <param name="tvwGroup">Groups TreeView</param>
        /// <param name="intUser">User Id</param>
        private void putTreeUserGroups(TreeView tvwGroup, int intUser)
        {
            // Every root node in tvwGroup and its descendants are saved.
            try
            { 
                foreach (TreeNode tnRoot in tvwGroup.Nodes)
                {
                    //* each root node of the tree, to avoid recursion
                    if (tnRoot.Checked == true)
                    {
                        //* bc group selected
                        this.insertUserGroups(intUser, Convert.ToInt32(tnRoot.Tag));
                    }

                    //* update rest of the tree
                    this.insertTreeUserGroups(tnRoot, intUser);
                }
            }
            catch (Exception ex)
            {
                //*******************
                //* Logfile
                //*******************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
        }

        /// <summary>
        /// BrowseControl: Updates allowed operations
        /// </summary>
        /// <param name="userId">Authorised user id</param>
        /// <param name="strOperation">Allowed operations string</param>
        private void updateOperations(int userId, string strOperation)
        {
            FbCommand cmdCommand = null;
            FbConnection cnCon = null;
            FbParameter pOperatorID = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            // The operations parameter is declared as Char with size 256, while applyOperations
            // always passes a 32-character string.
            FbParameter pOperatorOperations = new FbParameter("@OPERATOR_OPERATIONS", FbDbType.Char, 256 );

            try
            {
                //* database connection
                cnCon = new FbConnection(conn.bConnection.connectionString);
                cnCon.Open();

                //* sql command
				cmdCommand = new FbCommand("UPDATE_OPERATOR_OPERATIONS", cnCon );
                cmdCommand.CommandType = CommandType.StoredProcedure;
                cmdCommand.Parameters.Add(pOperatorID);
                cmdCommand.Parameters.Add(pOperatorOperations);

                //* add parameters
                pOperatorID.Value = userId ;
                // The string is passed as built by applyOperations. Character i stands for
                // operation i, and '1' means allowed.
                pOperatorOperations.Value = strOperation;

                //* execute
                cmdCommand.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
            finally
            {
				cnCon.Close();
				cnCon.Dispose();
                if (cmdCommand != null) cmdCommand.Dispose();
                pOperatorOperations = null;
                cmdCommand = null;
                pOperatorID = null;
            }
        }


        /// <summary>
        /// BrowseControl: Inserts selected groups for authorised user 
        /// </summary>
        /// <param name="userId">Authorised user id</param>
        /// <param name="GroupId">Group id</param>
        private void insertUserGroups(int userId, int GroupId)
        {
            FbCommand cmdCommand = null;
            FbConnection cnCon = null;
            // Opens and closes its own connection for a single insert. A tree with many checked
            // groups therefore opens one connection per group.
            FbParameter pOperatorID = new FbParameter("@OPERATOR_ID", FbDbType.Integer) ;
            FbParameter pGroupID = new FbParameter("@GROUP_ID", FbDbType.Integer);

            try
            {
                //* database connection
                cnCon = new FbConnection(conn.bConnection.connectionString);
                cnCon.Open();

                //* sql command
                cmdCommand = new FbCommand("INSERT_OPERATOR_GROUP_TABLE", cnCon);
                cmdCommand.CommandType = CommandType.StoredProcedure;
                cmdCommand.Parameters.Add(pOperatorID );
                cmdCommand.Parameters.Add(pGroupID);

                //* add parameters
                pOperatorID.Value = userId ;
                pGroupID.Value = GroupId;

                //* execute
                cmdCommand.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
            finally
            {
                //* close database connection
				cnCon.Close();
				cnCon.Dispose();
                if (cmdCommand != null) cmdCommand.Dispose();
				cnCon = null;
                cmdCommand = null;
                pOperatorID = null;
                pGroupID = null;
            }
        }

        /// <summary>
        /// BrowseControl: Checks if authorised user exists
        /// </summary>
        /// <param name="intOPID">Authorised user id</param>
        /// <returns>True if user extists</returns>
        public bool UserExists(int intOPID)
        {
            // A failed lookup is logged and rethrown by the catch. Callers treat false as "user is gone".
            bool blnResult = false;
            int intResult = 0;
            FbCommand cmdCommand = null;
            FbConnection cnCon = null;
            FbParameter pOperatorID = new FbParameter("@OPERATOR_ID", FbDbType.Integer);

            try
            {
                //* database connection
                cnCon = new FbConnection(conn.bConnection.connectionString);
                cnCon.Open();

                //* sql command
                cmdCommand = new FbCommand("VALID_OPERATOR", cnCon);
                cmdCommand.CommandType = CommandType.StoredProcedure;
                cmdCommand.Parameters.Add(pOperatorID);

                //* add parameters
                pOperatorID.Value =  intOPID;

                //* execute
                intResult = Convert.ToInt32(cmdCommand.ExecuteScalar());

                // The scalar result is read as a count, and any value above zero means the user
                // exists. A null result counts as zero, and a value that cannot be converted is
                // logged and rethrown by the catch.
                if (intResult > 0)
                {
                    blnResult = true;
                }
            }
            catch (Exception ex)
            {

                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                // A failed lookup, such as a dropped connection, is rethrown so that callers do
                // not take it for a deleted user.
                blnResult = false;
                throw (ex);
            }
            finally
            {
                //* close database connection
				cnCon.Close();
				cnCon.Dispose();
                if (cmdCommand != null) cmdCommand.Dispose();
				cnCon = null;
                cmdCommand = null;
                pOperatorID = null;
            }

            return blnResult;
        }

        /// <summary>
        /// BrowseControl: Checks if an authorised user has got a defined authorisation 
        /// </summary> 
        /// <param name="UserId">Authorised user id</param>
        /// <param name="intOperationValue">Operation value</param>
        /// <returns>True if allowed</returns>
        public bool allowOperation(int UserId, int intOperationValue)
        {
            // Reads the user's flag string from the database on every call and tests one character
            // of it. If no string is available and the user no longer exists, it shuts the
            // application down instead of returning.
            FbCommand cmdCommand = null;
            FbConnection cnCon = null;
            FbParameter pOperatorID = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            string strOperatorOperations = null;
            bool blnResult = false;
            
            try
            {
                //* database connection
                cnCon = new FbConnection(conn.bConnection.connectionString);
                cnCon.Open();

                //* sql command
                cmdCommand = new FbCommand("GET_OPERATIONS", cnCon);
                cmdCommand.CommandType = CommandType.StoredProcedure;
                cmdCommand.Parameters.Add(pOperatorID);

                //* add parameters
                pOperatorID.Value =  UserId;

                //* execute
                strOperatorOperations = Convert.ToString(cmdCommand.ExecuteScalar());

                //* close databse connection
				cnCon.Close();

                // Character intOperationValue decides the result: '1' allows the operation and any
                // other character denies it. An index outside the string throws
                // IndexOutOfRangeException, which is logged and rethrown.
                if ((strOperatorOperations != null) && (strOperatorOperations != ""))
                {
                    if (strOperatorOperations[intOperationValue].ToString() == "1")
                    {
                        blnResult = true;
                    }
                }
                else
                {
                    // The shutdown order matters. The list is cleared and the form disabled first,
                    // so no further actions start. Then the error is logged, the user is told, the
                    // role is set to -1 and the forms are closed. The log is closed last, just
                    // before Environment.Exit ends the process with code 1.
                    if (UserExists(UserId) == false)
                    {
                        //* clear dashboard
                        comn.config.g_frmBC.lvwBC.Clear();
                        
                        //* disable menu
                        comn.config.g_frmBC.Enabled = false;
                        
                        clsLogToFile.WriteFile("Current user does not exist. Application is going to quit...!", clsLogToFile.LOGTYPE.bcLogError, true);
                        
						// The message box is modal, so the forms are not closed until the user has
						// acknowledged it.
						MessageBox.Show("Current user does not exist. Application is going to quit...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);

                        //* reset current operator
                        comn.config.g_INTUSERROLE = -1;
                        comn.config.g_frmBC.closeAll();

                        // The log is closed before the process exits so that the error lines above
                        // are written to the file.
                        clsLogToFile.logClose();
                        Environment.Exit(1);
                    }
                }
            }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }
            finally
            {
                //* close database connection
				cnCon.Close();
				// The connection was already closed inside the try on success. Closing it again
				// here has no effect and covers the path where an exception skipped that earlier
				// close.
				cnCon.Dispose();
                if (cmdCommand != null) cmdCommand.Dispose();
				cnCon = null;
                cmdCommand = null;
                pOperatorID = null;
            }

            return blnResult;
        }

        /// <summary>
        /// BrowseControl: Checks if an authorised user has got a defined authorisation 
        /// </summary>
        /// <param name="strOperations">String of operations</param>
        /// <param name="intOperationValue">Operation value</param>
        /// <returns>True if allowed</returns>
        public bool allowedOperation(ref string strOperations, int intOperationValue)
        {
            // Tests a flag string the caller already holds, for example one returned by
            // getUserOperations, so a check costs no database call unless the string is empty. The
            // ref string is read but never changed.
            bool blnResult = false;

            try
            {
                // A null or empty string, which is what a DBNull from GET_OPERATIONS becomes, is
                // taken as a sign that the user may have been removed.
                if ((strOperations != null) && (strOperations != ""))
                {
                    if (strOperations[intOperationValue].ToString() == "1")
                    {
                        blnResult = true;
                    }
                }
                else
                {
                    // The existence check uses the global comn.config.g_INTOPERATOR, not a
                    // parameter. If that user still exists, the method simply returns false.
                    if (UserExists(comn.config.g_INTOPERATOR) == false)
                    {
                        //* clear dashboard
                        comn.config.g_frmBC.lvwBC.Clear();

                        //* disable menu
                        comn.config.g_frmBC.Enabled = false;

                        clsLogToFile.WriteFile("Current user does not exist. Application is going to quit...!", clsLogToFile.LOGTYPE.bcLogError, true);

                        MessageBox.Show("Current user does not exist. Application is going to quit...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);

                        //* reset current operator
                        comn.config.g_INTUSERROLE = -1;
                        comn.config.g_frmBC.closeAll();

                        clsLogToFile.logClose();
                        // The same shutdown sequence as allowOperation runs here, and
                        // Environment.Exit ends the process with code 1 without returning.
                        Environment.Exit(1);
                    }
                }
            }
            catch (Exception ex)
            {
                //*****************************************
                //* Logfile
                //*****************************************
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw (ex);
            }

            // The method returns true only when the indexed character is '1'. An empty string
            // returns false whenever the application keeps running.
            return blnResult;
        } 

        /// <summary>
        /// Operation numbers are positions in the operator's 32-character permission string, the
        /// same numbers as comn.config.Operation (frmOperations lists them with their captions).
        /// </summary>
        public enum UserOperation
        {
            SERVICECONTROL = 1,
            DROPFILES = 2,
            INTERNETOPERATION = 3,
            SYSTEMSTARTSHUTDOWN = 4,
            SYSTEMLOCK = 5,
            ROOT = 6,
            GENERALSETTINGS = 7,
            REGISTRATION = 8,
            USERMANAGEMENT = 9,
            URLFILTER = 10,
            URLLIST_ADD = 11,
            URLLIST_DELETE = 12,
            URLLIST_IMPORT = 13,
            URLLIST_EXPORT = 14,
            APPFILTER = 16,
            APPLIST_ADD = 17,
            APPLIST_DELETE = 18,
            APPLIST_IMPORT = 19,
            APPLIST_EXPORT = 20,
            APPSCHEDULER = 22,
            GROUPSETTINGS = 23,
            CLIENTSETTINGS = 24,
            INHERITSETTINGS = 25,
            IMPORTUSERS = 27,
            REMOTEINSTALL = 28,
            REDIRECTUSER = 29,
            EDITOWNPASSWORD = 30,
            SHUTDOWN = 31
        }

        /// <summary>
        /// Operation numbers behind the toolbar buttons; each is the number that showMenuItems
        /// tests for the menu item of the same job (the add-group test is the root access one).
        /// </summary>
        public enum operationList
        {
            opnBrowseControlInternetScheduler = 3,
            opnBrowseControlAddGroup = 6,
            opnBrowseControlOptions = 10,
            opnBrowseControlAppBlock = 16,
            opnBrowseControlAppScheduler = 22,
            opnBrowseControlGroupSettings = 23,
            opnBrowseControlClientSettings = 24,
            opnBrowseControlCopy = 25,
            opnBrowseControlShutdownScheduler = 31
        }

        /// <summary>
        /// Values of config.g_INTUSERROLE as stored in OPERATOR_PERMISSIONS: 0 administrator,
        /// 1 restricted operator.
        /// </summary>
        public enum USERROLE
        {
            ADMINISTRAOR = 0,
            SUPERVISOR = 1
        }

        /// <summary>
        /// Operation numbers of the tree edits: create/edit/delete groups, drag and drop, root
        /// access.
        /// </summary>
        public enum OPERATIONS
        {
            OP_MODIFY = 0,
            OP_MOVE = 2,
            OP_ALL = 6
        }

        /// <summary>
        /// The same numbers as plain integers, for callers that pass them to allowOperation
        /// without a cast.
        /// </summary>
        public static class g_BConsoleOps
        {
            public const int isModify = 0;
            public const int isMove = 2;
        }

        /// <summary>
        /// Adding under the base group needs root access; adding under another group needs the
        /// create/edit/delete operation.
        /// </summary>
        public enum enumOperations
        {
            rsUPDATE = 0,
            rsADD = 6
        }
    }
 
}

namespace BrowseControl.bcObj
{
    /// <summary>
    /// Operation numbers that getOperatorSettings tests when it enables the main menu; each is the
    /// number showMenuItems uses for the same item.
    /// </summary>
    public enum operationid
    {
        gADDCLIENT = 0,
        gSCHEDULER = 3,
        gREGISTRATION = 8,
        gOPERATORS = 9,
        gFORBIDDENURL = 10,
        gAPPBLOCKER = 16,
        gAPSCHEDULER = 22,
        gSETTINGS = 23,
        gCLIENTSETTINGS = 24,
        gCOPYSETTINGS = 25,
        gIMPORT = 27,
        gADVFAVORITES = 28,
        gCONSOLESETTINGS = 29
    }
}
