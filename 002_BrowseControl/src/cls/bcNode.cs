/*
 * Reads and writes the group hierarchy through Firebird stored procedures and turns the results
 * into TreeView nodes and ListView rows. Most public methods open their own connection from
 * bConnection.connectionString, run one procedure and close it. The tree loaders instead share one
 * connection that is passed down through their recursion. GetOneSystem, GetOneUser and
 * getComputerUsersDisconnected hand an open reader to the caller, who must close it. The static
 * comn.config.g_INTBCMODE picks computers (0) or users (1) as leaf items, and g_INTUSERROLE with
 * g_INTOPERATOR narrow what an operator sees. Nodes carry the database id as Tag and an image
 * index that later calls read back: 1 for groups, 3 or 4 for leaves.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Diagnostics;
using System.ServiceProcess;
using System.Runtime.InteropServices;
using System.Management;
using System.Security.Principal;
using BrowseControl.conn;
using BrowseControl.comn;
using BrowseControl;
using FirebirdSql.Data.FirebirdClient;

namespace BrowseControl.cls
{
    /// <summary>
    /// Holds no fields, so any instance behaves like any other. All shared state lives in the
    /// static comn.config settings and bConnection.connectionString, which every method reads at
    /// call time.
    /// </summary>
    public class bcNode
    {
        /// <summary>
        /// Renames the group whose id is in strGroupTag through UPDATE_GROUP. Returns true only
        /// when the RES_TYPE output is positive. Zero or a negative value returns false without an
        /// exception, while database errors are logged and rethrown.
        /// </summary>
        public bool editGroupName(System.String strNewName, System.String strGroupTag)
        {
            bool returnValue = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbParameter prmGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            // The name is sent as VarChar 50, wider than the 30 characters checkLabelLength
            // accepts and insertNewGroup's VarChar 30.
            FbParameter prmNewVal = new FbParameter("@NEW_GROUP_NAME", FbDbType.VarChar, 50);
            FbParameter prmRetVal = new FbParameter("@RES_TYPE", FbDbType.Integer);
            int intRetVal = 0;
            try
            {
                // Each call opens a fresh connection from the shared connection string, so the
                // rename runs on its own and is not grouped with any other call made here.
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("UPDATE_GROUP", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmGroupId);
                sqlCmd.Parameters.Add(prmNewVal);
                sqlCmd.Parameters.Add(prmRetVal);

                // RES_TYPE must be marked Output before ExecuteNonQuery; otherwise it is treated
                // as an input and its Value is not filled from the procedure's result.
                sqlCmd.Parameters["@RES_TYPE"].Direction = ParameterDirection.Output;

                // Tree tags are strings, so the id is trimmed and passed as a string into the
                // Integer parameter.
                prmGroupId.Value = strGroupTag.Trim();
                prmNewVal.Value = strNewName;

                sqlCmd.ExecuteNonQuery();
                // The unboxing cast expects an int back. Example: RES_TYPE 1 gives true, and 0
                // gives false.
                intRetVal = (int)sqlCmd.Parameters["@RES_TYPE"].Value;

                if (intRetVal > 0)
                {
                    returnValue = true;
                }

            }
            catch (Exception Ex)
            {
                // The log line is the HRESULT from Marshal.GetHRForException, then the message and
                // the stack trace, all in one entry. Every method here that logs uses the same
                // layout.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                // The connection and then the command are released. The nulling that follows only
                // drops references.
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmGroupId = null;
                prmNewVal = null;
                prmRetVal = null;

                sqlConn = null;
                sqlCmd = null;
            }

            return returnValue;
        }

        /// <summary>
        /// Sets the alias of the computer whose id is strTagName through UPDATE_COMPUTER. The
        /// loaders show ALIAS as the computer's text in both tree and list. Returns true only when
        /// RET_VAL is positive.
        /// </summary>
        public bool editSystemName(System.String strNewName, System.String strTagName)
        {
            bool returnValue = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbParameter prmGroupTag = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
            // ALIAS is limited to 30 characters, the same bound checkLabelLength enforces with its
            // check for fewer than 31.
            FbParameter prmNewVal = new FbParameter("@ALIAS", FbDbType.VarChar, 30);
            FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("UPDATE_COMPUTER", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmGroupTag);
                sqlCmd.Parameters.Add(prmNewVal);
                sqlCmd.Parameters.Add(prmRetVal);

                // The indexer returns the same object as prmRetVal, so setting Direction here is
                // what lets prmRetVal.Value be read after execution.
                sqlCmd.Parameters["@RET_VAL"].Direction = ParameterDirection.Output;


                prmGroupTag.Value = strTagName.Trim();
                prmNewVal.Value = strNewName;
                sqlCmd.ExecuteNonQuery();
                // A positive RET_VAL means the procedure reports the update done. Zero or negative
                // returns false.
                if ((int)prmRetVal.Value > 0)
                {
                    returnValue = true;
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();

                sqlConn = null;
                sqlCmd = null;
                prmGroupTag = null;
                prmNewVal = null;
                prmRetVal = null;

            }

            return returnValue;
        }

        /// <summary>
        /// Moves the item whose id is strCurTag under the group strGroupTag through ITEM_DRAG.
        /// blnGroupDrag tells the procedure whether the moved item is a group or a leaf. The caller
        /// learns success only from a positive RET_VAL, and errors are logged and rethrown.
        /// </summary>
        public bool DragNode(string strCurTag, string strGroupTag, bool blnGroupDrag)
        {
            bool returnValue = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            // GROUP_ID is the drop target and CUR_ID the item being moved. Mixing them up would
            // move the target into the dragged item.
            FbParameter prmId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmNodeId = new FbParameter("@CUR_ID", FbDbType.Integer);
            FbParameter prmGroup = new FbParameter("@FORCEGROUP", FbDbType.Integer);
            FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("ITEM_DRAG", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                // Direction is set on the parameter object before it joins the collection, which
                // has the same effect as setting it afterwards through the indexer.
                prmRetVal.Direction = ParameterDirection.Output;
                sqlCmd.Parameters.Add(prmId);
                sqlCmd.Parameters.Add(prmNodeId);
                sqlCmd.Parameters.Add(prmGroup);
                sqlCmd.Parameters.Add(prmRetVal);

                prmId.Value = strGroupTag.Trim();
                prmNodeId.Value = strCurTag.Trim();
                // FORCEGROUP is 1 when a group is dragged and 2 for anything else; no other values
                // are ever sent.
                if (blnGroupDrag == true)
                {
                    prmGroup.Value = 1;
                }
                else
                {
                    prmGroup.Value = 2;
                }
                sqlCmd.ExecuteNonQuery();
                // Convert.ToInt32 accepts any numeric type the provider returns for RET_VAL,
                // unlike the unboxing casts used by the other write methods.
                if (Convert.ToInt32(prmRetVal.Value) > 0)
                {
                    returnValue = true;
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmId = null;
                prmNodeId = null;
                prmGroup = null;
                prmRetVal = null;

                sqlConn = null;
                sqlCmd = null;

            }

            return returnValue;
        }


        /// <summary>
        /// Deletes the group strGroupId, but first refuses when its subtree still holds leaves of
        /// the current mode. strGroup is only the display name used in messages. Unlike the other
        /// delete methods, this one reports problems in a MessageBox and returns false rather than
        /// throwing.
        /// </summary>
        public bool deleteGroup(System.String strGroupId, System.String strGroup)
        {
            bool returnValue = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbParameter prmGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);

            try
            {
                // In user mode (1), the recursive UserExists walks every subgroup. A single user
                // anywhere below blocks the delete, and the method returns before any connection
                // is opened.
                if ((comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode) & (UserExists(Convert.ToInt32(strGroupId))))
                {
                    MessageBox.Show("Cannot delete the group " + strGroup + ". It contains child users.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return false;
                }

                // Computer mode (0) runs the same subtree check through ComputerExists.
                if ((comn.config.g_INTBCMODE == 0) & (ComputerExists(Convert.ToInt32(strGroupId))))
                {
                    MessageBox.Show("Cannot delete the group " + strGroup + ". It contains child computers.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return false;
                }

                // The connection is only opened once both subtree checks have passed.
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("DELETE_GROUP", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmGroupId);
                sqlCmd.Parameters.Add(prmRetVal);

                sqlCmd.Parameters["@RET_VAL"].Direction = ParameterDirection.Output;

                // Converted here, so a non-numeric id throws FormatException, and the catch below
                // shows it as a message box.
                prmGroupId.Value = Convert.ToInt32(strGroupId);

                sqlCmd.ExecuteNonQuery();
                // A positive RET_VAL means the group was deleted. Zero is the procedure's refusal
                // and is reported to the user, while a negative value returns false with no
                // message.
                if ((int)prmRetVal.Value > 0)
                {
                    returnValue = true;
                }
                else if ((int)prmRetVal.Value == 0)
                {
                    MessageBox.Show("Cannot delete the group " + strGroup + ". It contains elements...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }

            catch (Exception Ex)
            {
                // Any exception is logged and then shown with the same wording as a non-empty
                // group, after which the method returns false.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show("Cannot delete the group " + strGroup + ". It contains Elements.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                // sqlConn is still null when one of the early returns above was taken, so the
                // cleanup checks it first.
                if (sqlConn != null)
                {
                    sqlConn.Close();
                    sqlConn.Dispose();
                    if (sqlCmd != null) sqlCmd.Dispose();
                }
                prmGroupId = null;
                prmRetVal = null;

                sqlConn = null;
                sqlCmd = null;
            }

            return returnValue;
        }

        /// <summary>
        /// Deletes one computer by id through DELETE_COMPUTER. Returns true when RET_VAL is
        /// positive; zero or negative means nothing was deleted and is not treated as an error.
        /// Exceptions are logged and rethrown.
        /// </summary>
        public bool deleteSystem(System.String strTag)
        {
            bool returnValue = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbParameter prmId = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
            FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("DELETE_COMPUTER", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                prmRetVal.Direction = ParameterDirection.Output;
                sqlCmd.Parameters.Add(prmId);
                sqlCmd.Parameters.Add(prmRetVal);


                // The tag is converted only after the connection is open, so a non-numeric tag
                // throws here; the finally still closes the connection.
                prmId.Value = Convert.ToInt32(strTag);

                sqlCmd.ExecuteNonQuery();
                if ((int)prmRetVal.Value > 0)
                {
                    returnValue = true;
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmId = null;
                prmRetVal = null;

                sqlConn = null;
                sqlCmd = null;
            }

            return returnValue;
        }

        /// <summary>
        /// Same call shape as deleteSystem, but it removes a user through DELETE_USER, keyed by
        /// USER_ID.
        /// </summary>
        public bool deleteUser(System.String strTag)
        {
            bool returnValue = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbParameter prmId = new FbParameter("@USER_ID", FbDbType.Integer);
            FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("DELETE_USER", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                prmRetVal.Direction = ParameterDirection.Output;
                sqlCmd.Parameters.Add(prmId);
                sqlCmd.Parameters.Add(prmRetVal);


                // USER_ID comes from a list or tree Tag holding the id as text, as stored by the
                // user loaders.
                prmId.Value = Convert.ToInt32(strTag);


                sqlCmd.ExecuteNonQuery();
                if ((int)prmRetVal.Value > 0)
                {
                    returnValue = true;
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmId = null;
                prmRetVal = null;

                sqlConn = null;
                sqlCmd = null;
            }

            return returnValue;
        }

        /// <summary>
        /// Same call shape as deleteSystem, but it runs FORCED_DELETE_COMPUTER. On the C# side the
        /// two differ only in the procedure name.
        /// </summary>
        public bool ForcedDeleteSystem(System.String strTag)
        {
            bool returnValue = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbParameter prmId = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
            FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("FORCED_DELETE_COMPUTER", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                prmRetVal.Direction = ParameterDirection.Output;
                sqlCmd.Parameters.Add(prmId);
                sqlCmd.Parameters.Add(prmRetVal);


                prmId.Value = Convert.ToInt32(strTag);

                sqlCmd.ExecuteNonQuery();
                if ((int)prmRetVal.Value > 0)
                {
                    returnValue = true;
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmId = null;
                prmRetVal = null;

                sqlConn = null;
                sqlCmd = null;
            }

            return returnValue;
        }
        /// <summary>
        /// check tree have any node added or not 
        /// </summary>
        /// <returns>
        /// true if root id exist on table or false
        /// </returns>
        public bool checkRootOK()
        {
            bool returnValue = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            int intRetVal = 0;
            FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();
                // DEFAULT_GROUP_TABLE takes no inputs. Its only output, RET_VAL, decides the
                // result: for example, 1 gives true and 0 gives false.
                sqlCmd = new FbCommand("DEFAULT_GROUP_TABLE", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmRetVal);
                sqlCmd.Parameters["@RET_VAL"].Direction = ParameterDirection.Output;

                sqlCmd.ExecuteNonQuery();
                intRetVal = (int)sqlCmd.Parameters["@RET_VAL"].Value;
                if (intRetVal > 0)
                {
                    returnValue = true;
                }

            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmRetVal = null;
                sqlConn = null;
                sqlCmd = null;
            }

            return returnValue;
        }

        /// <summary>
        /// Overload for the unfiltered tree: operator id 0 makes the loader fetch the whole
        /// hierarchy instead of one operator's groups.
        /// </summary>
        public void getTreeDetails(ref System.Windows.Forms.TreeView tvwBC, bool blnSort)
        {
            getTreeDetails(ref tvwBC, blnSort, 0);
        }
        /// <summary>
        /// get the details 
        /// </summary>
        /// <param name="tvwBC">Tree view where node are to be added</param>
        /// <param name="blnSort">sort flag</param>
        /// 
        public void getTreeDetails(ref System.Windows.Forms.TreeView tvwBC, bool blnSort, int intuserId)
        {
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbDataReader sqlDr = null;
            System.Windows.Forms.TreeNode nodMyNode = null;
            operations clsOprs = new operations();

            try
            {
                if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & comn.config.g_INTUSERROLE != -1)
                {
                    clsOprs = new operations();
                    clsOprs.allowOperation(comn.config.g_INTOPERATOR, (int)operations.OPERATIONS.OP_ALL);
                    clsOprs = null;
                }

                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                // GET_ROOT returns the top-level groups. Each becomes a root node with image 0,
                // separate from the image 1 used for nested groups, so getSortedIndex never counts
                // a root as a group.
                sqlCmd = new FbCommand("GET_ROOT", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                // Existing nodes are collapsed but not removed, so new roots are appended after
                // anything already in tvwBC.
                tvwBC.CollapseAll();
                // CloseConnection ties the connection to this reader. The child loaders below run
                // their own commands on the same sqlConn while this reader is still positioned on
                // a row.
                sqlDr = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection);

                while (sqlDr.Read())
                {
                    nodMyNode = new System.Windows.Forms.TreeNode(sqlDr["GROUP_NAME"].ToString(), 0, 0);
                    // Root tags are trimmed strings of GROUP_ID, the form the child loaders send
                    // back as their parent or group id.
                    nodMyNode.Tag = Convert.ToString(sqlDr["GROUP_ID"]).Trim();
                    tvwBC.Nodes.Add(nodMyNode);
                    // intuserId 0 loads the full hierarchy, and any other value loads only the
                    // groups assigned to that operator. Within each branch, g_INTBCMODE 0 fills
                    // computers and any other value fills users.
                    if (intuserId != 0)
                    {
                        if(comn.config.g_INTBCMODE == 0)
                        {
                            getNodeContentsOfOperator(nodMyNode, intuserId, blnSort, sqlConn); 
                        }
                        else
                        {
                            getUserNodeContentsOfOperator(nodMyNode, intuserId, blnSort, sqlConn);
                        }
                    }
                    else
                    {
                        if(comn.config.g_INTBCMODE == 0)
                        {
                            getNodeContents(nodMyNode, blnSort, sqlConn);
                        }
                        else
                        {
                            getUserNodeContents(nodMyNode, blnSort, sqlConn);
                        }
                    }
                }
                // close the data reader
                sqlDr.Close();
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }

                // close the connection
                if (sqlConn != null)
                {
                    sqlConn.Close();
                    sqlConn.Dispose();
                }
                if (sqlCmd != null) sqlCmd.Dispose();
                sqlCmd = null;
                sqlDr = null;
                sqlConn = null;
                clsOprs = null;
                // Expanding the first root runs even after an exception, and only when tvwBC
                // holds at least one node at that point.
                if (tvwBC.Nodes.Count > 0)
                {
                    tvwBC.Nodes[0].Expand();
                }
            }
        }


        //Function to return the child nodes of this node depending on the whether it is in sorted state or not
        public void getNodeContentsOfOperator(System.Windows.Forms.TreeNode nodMyNode, int intuserId, bool blnsort)
        {
            // Delegates to the connection overload with no connection supplied.
            getNodeContentsOfOperator(nodMyNode, intuserId, blnsort, null);
        }

        /// <summary>
        /// Adds under nodMyNode every group assigned to operator intuserId, then fills each group's
        /// computers. SP_GET_GROUPS_OPERATOR is keyed by operator rather than by parent, so
        /// nodMyNode's own id is never sent. The operator's groups appear directly beneath it as
        /// one flat level.
        /// </summary>
        public void getNodeContentsOfOperator(System.Windows.Forms.TreeNode nodMyNode, int intuserId, bool blnsort, FbConnection Con)
        {
            FbCommand sqlCmd = null;
            FbCommand sqlCmd1 = null;
            FbDataReader sqlDr = null;
            System.Windows.Forms.TreeNode nodChild = null;
            FbParameter prmnodeId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmnodeIdp = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbParameter prmsorted = new FbParameter("@SORTED", FbDbType.Integer);

            try
            {
                sqlCmd = new FbCommand("SP_GET_GROUPS_OPERATOR", Con);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmnodeIdp);
                sqlCmd.Parameters.Add(prmsorted);

                sqlCmd1 = new FbCommand("GET_COMPUTERS", Con);
                sqlCmd1.CommandType = CommandType.StoredProcedure;
                sqlCmd1.Parameters.Add(prmnodeId);
                sqlCmd1.Parameters.Add("@SORTED", FbDbType.Integer).Value = blnsort ? 1 : 0;


                prmnodeIdp.Value = intuserId;
                // blnsort true sends 1 and false sends 0; no other values reach SORTED.
                if (blnsort == true)
                {
                    prmsorted.Value = 1;
                }
                else
                {
                    prmsorted.Value = 0;
                }

                // Returns all of the operator's groups in one result set, ordered by the procedure
                // according to SORTED.
                sqlDr = sqlCmd.ExecuteReader();

                while (sqlDr.Read())
                {
                    prmnodeId.Value = sqlDr["GROUP_ID"];

                    // Group nodes use image 1 and selected image 2, the image values
                    // getSortedIndex looks for when placing a new group.
                    nodChild = new System.Windows.Forms.TreeNode(sqlDr["GROUP_NAME"].ToString(), 1, 2);
                    nodChild.Tag = sqlDr["GROUP_ID"].ToString();
                    // getGroupContentsOfOperator adds only computers and makes no further group
                    // calls, so operator trees stop at assigned groups and their computers.
                    nodMyNode.Nodes.Add(nodChild);
                    //Recursive function to return the child nodes of this group
                    getGroupContentsOfOperator(nodChild, intuserId, blnsort, Con);
                }
                // Closed here on the normal path; the finally closes it again only if an exception
                // left it open.
                sqlDr.Close();

                if ((Convert.ToInt32(nodMyNode.Tag) == 1 & comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & comn.config.g_INTUSERROLE != -1))
                {
                    operations clsOprs = new operations();
                    if (clsOprs.allowOperation(comn.config.g_INTOPERATOR, (int)operations.OPERATIONS.OP_ALL))
                    {
                        return;
                    }
                    else
                    {
                        if (!(clsOprs.UserExists(comn.config.g_INTOPERATOR)))
                        {
                            return;
                        }
                    }
                    clsOprs = null;

                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }

                // close the connection
                sqlCmd.Dispose();
                nodChild = null;
                sqlCmd = null;
                sqlCmd1 = null;
                prmnodeId = null;
                prmsorted = null;
                prmnodeIdp = null;
                prmsorted = null;
                sqlDr = null;
                Con = null;
            }
        }

        /// <summary>
        /// Appends to nodMyNode the computers of the group whose id is in its Tag, through
        /// GET_COMPUTERS on the shared connection Con. It adds leaves only and never descends into
        /// subgroups. Each computer's image reflects its CONNECTION_STATUS.
        /// </summary>
        public void getGroupContentsOfOperator(System.Windows.Forms.TreeNode nodMyNode, int intuserId, bool blnsort, FbConnection Con)
        {
            FbCommand sqlCmd = null;
            FbDataReader sqlDr = null;
            System.Windows.Forms.TreeNode nodChild = null;
            int intImage = 0;

            FbParameter prmnodeId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmnodeIdp = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbParameter prmsorted = new FbParameter("@SORTED", FbDbType.Integer);

            try
            {
                // Runs on the caller's connection, so the reader opened here must be closed before
                // control returns to the caller's own read loop, which the finally does.
                sqlCmd = new FbCommand("GET_COMPUTERS", Con);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmnodeId);
                sqlCmd.Parameters.Add(prmsorted);


                prmnodeId.Value = nodMyNode.Tag;
                prmnodeIdp.Value = intuserId;
                if (blnsort == true)
                {
                    prmsorted.Value = 1;
                }
                else
                {
                    prmsorted.Value = 0;
                }
                //GETTING ALL COMPUTERS
                if ((Convert.ToInt32(nodMyNode.Tag) == 1 & comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & comn.config.g_INTUSERROLE != -1))
                {
                    operations clsOprs = new operations();
                    if (clsOprs.allowOperation(comn.config.g_INTOPERATOR, (int)operations.OPERATIONS.OP_ALL))
                    {
                        return;
                    }
                    else
                    {
                        if (!(clsOprs.UserExists(comn.config.g_INTOPERATOR)))
                        {
                            return;
                        }
                    }
                    clsOprs = null;

                }
                prmnodeId.Value = nodMyNode.Tag;
                // GET_COMPUTERS is asked for the computers of this one group, with the sort flag
                // set above.
                sqlDr = sqlCmd.ExecuteReader();
                while (sqlDr.Read())
                {
                    // CONNECTION_STATUS 1 gives image 3, and any other value gives image 4. Both
                    // count as leaves for getFirstSystemIndex and getSortedIndex.
                    if (Convert.ToInt32(sqlDr["CONNECTION_STATUS"]) == 1)
                    {
                        intImage = 3;
                    }
                    else
                    {
                        intImage = 4;
                    }
                    nodChild = new System.Windows.Forms.TreeNode(sqlDr["ALIAS"].ToString(), intImage, intImage);
                    // The Tag is COMPUTER_ID as text, the same id deleteSystem, editSystemName and
                    // GetOneSystem expect.
                    nodChild.Tag = sqlDr["COMPUTER_ID"].ToString();
                    nodMyNode.Nodes.Add(nodChild);
                }

            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }

                // close the connection

                nodChild = null;
                sqlCmd = null;
                prmnodeId = null;
                prmsorted = null;
                prmnodeIdp = null;
                prmsorted = null;
                sqlDr = null;
                Con = null;
            }
        }

        /// <summary>
        /// User-mode counterpart of getGroupContentsOfOperator. It lists the users of the group in
        /// nodMyNode.Tag through GET_USERS, one level only, on the shared connection Con.
        /// </summary>
        public void getUserGroupContentsOfOperator(System.Windows.Forms.TreeNode nodMyNode, int intuserId, bool blnsort, FbConnection Con)
        {
            FbCommand sqlCmd = null;
            FbDataReader sqlDr = null;
            System.Windows.Forms.TreeNode nodChild = null;
            int intImage = 0;

            FbParameter prmnodeIdp = new FbParameter("@PARENT_ID", FbDbType.Integer);
            FbParameter prmnodeId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmsorted = new FbParameter("@SORTED", FbDbType.Integer);

            try
            {
                sqlCmd = new FbCommand("GET_USERS", Con);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmnodeId);
                sqlCmd.Parameters.Add(prmsorted);


                if (blnsort == true)
                {
                    prmsorted.Value = 1;
                }
                else
                {
                    prmsorted.Value = 0;
                }

                // The group id is taken from the node's Tag, which the caller has just set to the
                // GROUP_ID text.
                prmnodeId.Value = nodMyNode.Tag;
                sqlDr = sqlCmd.ExecuteReader();
                while (sqlDr.Read())
                {
                    // For example, LOGIN_COUNT 2 gives image 3 and 0 gives image 4; only a
                    // positive count selects 3.
                    if (Convert.ToInt32(sqlDr["LOGIN_COUNT"]) > 0)
                    {
                        intImage = 3;
                    }
                    else
                    {
                        intImage = 4;
                    }

                    nodChild = new System.Windows.Forms.TreeNode(sqlDr["USER_NAME"].ToString(), intImage, intImage);
                    // The Tag is USER_ID as text, the form deleteUser and GetOneUser convert back
                    // to an int.
                    nodChild.Tag = sqlDr["USER_ID"].ToString();
                    nodMyNode.Nodes.Add(nodChild);
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }

                // close the connection

                nodChild = null;
                sqlCmd = null;
                prmnodeId = null;
                prmsorted = null;
                prmnodeIdp = null;
                prmsorted = null;
                sqlDr = null;
                Con = null;
            }
        }

        public void getUserNodeContentsOfOperator(System.Windows.Forms.TreeNode nodMyNode, int intuserId, bool blnsort)
        {
            // Delegates to the connection overload with no connection supplied.
            getUserNodeContentsOfOperator(nodMyNode, intuserId, blnsort, null);
        }

        /// <summary>
        /// User-mode counterpart of getNodeContentsOfOperator. SP_GET_USERGROUPS_OPERATOR returns
        /// the groups assigned to intuserId; each is added under nodMyNode and then filled with its
        /// users by getUserGroupContentsOfOperator.
        /// </summary>
        public void getUserNodeContentsOfOperator(System.Windows.Forms.TreeNode nodMyNode, int intuserId, bool blnsort, FbConnection Con)
        {
            FbCommand sqlCmd = null;
            FbDataReader sqlDr = null;
            System.Windows.Forms.TreeNode nodChild = null;
            FbParameter prmnodeIdp = new FbParameter("@PARENT_ID", FbDbType.Integer);
            FbParameter prmnodeId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmnodeIdd = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbParameter prmsorted = new FbParameter("@SORTED", FbDbType.Integer);

            try
            {
                sqlCmd = new FbCommand("SP_GET_USERGROUPS_OPERATOR", Con);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmnodeIdd);
                sqlCmd.Parameters.Add(prmsorted);


                // Only OPERATOR_ID and SORTED are attached to this command; the group and parent
                // parameters are never added to it.
                prmnodeIdd.Value = intuserId;
                if (blnsort == true)
                {
                    prmsorted.Value = 1;
                }
                else
                {
                    prmsorted.Value = 0;
                }

                sqlDr = sqlCmd.ExecuteReader();

                while (sqlDr.Read())
                {
                    prmnodeId.Value = sqlDr["GROUP_ID"];

                    // The same image pair (1 and 2) as computer-mode groups, so getSortedIndex
                    // treats these nodes as groups too.
                    nodChild = new System.Windows.Forms.TreeNode(sqlDr["GROUP_NAME"].ToString(), 1, 2);
                    nodChild.Tag = sqlDr["GROUP_ID"].ToString();
                    nodMyNode.Nodes.Add(nodChild);
                    //Recursive function to return the child nodes of this group
                    getUserGroupContentsOfOperator(nodChild, intuserId, blnsort, Con);
                }
                sqlDr.Close();

                if ((Convert.ToInt32(nodMyNode.Tag) == 1 & comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR))
                {
                    operations clsOprs = new operations();
                    if (clsOprs.allowOperation(comn.config.g_INTOPERATOR, (int)operations.OPERATIONS.OP_ALL))
                    {
                        return;
                    }
                    else
                    {
                        if (!(clsOprs.UserExists(comn.config.g_INTOPERATOR)))
                        {
                            return;
                        }
                    }
                    clsOprs = null;

                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }

                // close the connection
                sqlCmd.Dispose();
                nodChild = null;
                sqlCmd = null;
                prmnodeId = null;
                prmsorted = null;
                prmnodeIdp = null;
                prmsorted = null;
                sqlDr = null;
                Con = null;
            }
        }


        public void insertNewGroup(System.Windows.Forms.TreeNode nodMyNode, bool blnTreeSort)
        {
            // Tree overload: blnLVW false makes the new node selected and puts it straight into
            // label edit.
            insertNewGroup(nodMyNode, false, blnTreeSort);
        }

        /// <summary>
        /// Create a new group in database
        /// </summary>
        /// <param name="nodMyNode">parent node under which group need be create</param>
        public void insertNewGroup(System.Windows.Forms.TreeNode nodMyNode, bool blnLVW, bool blnTreeSort)
        {
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            System.Windows.Forms.TreeNode nodChild = null;
            // SCHEDULE_TYPE is always sent as 1 from here.
            FbParameter prmTree = new FbParameter("@SCHEDULE_TYPE", FbDbType.Integer);
            FbParameter prmParent = new FbParameter("@PARENT_ID", FbDbType.Integer);
            FbParameter prmName = new FbParameter("@GROUP_NAME", FbDbType.VarChar, 30);
            FbParameter prmGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("INSERT_GROUP_TABLE", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmTree);
                sqlCmd.Parameters.Add(prmParent);
                sqlCmd.Parameters.Add(prmName);
                sqlCmd.Parameters.Add(prmGroup);

                // GROUP_NAME and GROUP_ID are both outputs. The caller supplies only the parent,
                // and INSERT_GROUP_TABLE chooses the new group's name and id and returns them.
                sqlCmd.Parameters["@GROUP_NAME"].Direction = ParameterDirection.Output;
                sqlCmd.Parameters["@GROUP_ID"].Direction = ParameterDirection.Output;

                // The parent id is the clicked node's Tag, so the group is created beneath
                // whatever node the caller passed in.
                prmParent.Value = nodMyNode.Tag;
                prmTree.Value = 1;

                sqlCmd.ExecuteNonQuery();
                // If either output is null or DBNull, the insert is treated as failed: a message
                // is shown and no node is added.
                if (prmName.Value == null | prmGroup.Value == null | prmName.Value == DBNull.Value | prmGroup.Value == DBNull.Value)
                {
                    MessageBox.Show("Group name is not valid...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else
                {
                    nodChild = new System.Windows.Forms.TreeNode(prmName.Value.ToString(), 1, 2);
                    // The Tag holds the returned value object itself rather than a trimmed string
                    // as the loaders store. Calls that apply Convert.ToInt32 or ToString to the
                    // Tag still get the same id.
                    nodChild.Tag = prmGroup.Value;
                    // A sorted tree places the group alphabetically among the groups, while an
                    // unsorted one puts it after the last group, just before the first leaf.
                    // Example: with children Accounts, Sales and PC-01, the name Marketing goes to
                    // index 1 (before Sales) when sorted and to index 2 (before PC-01) when
                    // unsorted.
                    if (blnTreeSort == true)
                    {
                        nodMyNode.Nodes.Insert(getSortedIndex(nodMyNode, nodChild.Text, false), nodChild);
                    }
                    else
                    {
                        nodMyNode.Nodes.Insert(getFirstSystemIndex(nodMyNode), nodChild);
                    }
                    // From the tree, the label opens for editing and the tree's context menu is
                    // removed. From the list view (blnLVW true), the node is only selected.
                    if (blnLVW == false)
                    {
                        nodMyNode.TreeView.SelectedNode = nodChild;
                        nodMyNode.TreeView.SelectedNode.BeginEdit();

                        nodMyNode.TreeView.ContextMenu = null;
                    }
                    else
                    {
                        nodMyNode.TreeView.SelectedNode = nodChild;
                    }

                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmGroup = null;
                prmName = null;
                prmTree = null;
                prmParent = null;



                sqlCmd = null;
                sqlConn = null;
            }
        }

        /// <summary>
        /// Adds a user by name through INSERT_CONN_USER with login status 0, computer 0 and an
        /// empty description. Returns the procedure's single result converted to int, and a null
        /// result converts to 0. The starting -1 is never returned, because every exception is
        /// rethrown.
        /// </summary>
        public int insertADUser(System.String strUser)
        {
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbParameter prmName = new FbParameter("@USER_NAME", FbDbType.VarChar, 50);
            FbParameter prmStatus = new FbParameter("@LOGIN_STATUS", FbDbType.SmallInt);
            FbParameter prmComp = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
            FbParameter prmDesc = new FbParameter("@LOGIN_DESCRIPTION", FbDbType.VarChar, 100);
            int intRetVal = -1;

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("INSERT_CONN_USER", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmName);
                sqlCmd.Parameters.Add(prmStatus);
                sqlCmd.Parameters.Add(prmComp);
                sqlCmd.Parameters.Add(prmDesc);

                prmName.Value = strUser;
                prmStatus.Value = 0;
                prmComp.Value = 0;
                prmDesc.Value = "";

                // ExecuteScalar reads the first column of the first row, so the procedure's first
                // returned value becomes the method's result.
                intRetVal = Convert.ToInt32(sqlCmd.ExecuteScalar());
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmName = null;
                prmStatus = null;
                prmComp = null;
                prmDesc = null;
                sqlConn = null;
                sqlCmd = null;
            }
            return intRetVal;
        }

        /// <summary>
        /// return first other node appearance index from top
        /// </summary>
        /// <param name="nodCurNode">tree node whose index are returned</param>
        public int getFirstSystemIndex(System.Windows.Forms.TreeNode nodCurNode)
        {
            try
            {
                // Scans the children in order and returns the index of the first leaf, meaning
                // image 3 or 4. Example: Accounts(1), Sales(1), PC-01(3) gives 2. All groups gives
                // the child count, and no children or a null node gives 0. Because the loaders add
                // groups before leaves, this is also where an unsorted group insert lands.
                if (!(nodCurNode == null))
                {
                    if (!(nodCurNode.GetNodeCount(false) == 0))
                    {
                        foreach (System.Windows.Forms.TreeNode nodChild in nodCurNode.Nodes)
                        {
                            if (nodChild.ImageIndex == 3 | nodChild.ImageIndex == 4)
                            {
                                return nodChild.Index;
                            }
                        }
                        return nodCurNode.GetNodeCount(false);
                    }
                    else
                    {
                        return 0;
                    }
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            return 0;
        }


        /// <summary>
        /// return node index of new item added to tree
        /// </summary>
        /// <param name="nodCurNode">tree node whose sort need to update</param>
        /// <param name="strGroupName">value of item to be added</param>
        /// <param name="blnComputer">flag for the item is a computer or not</param>
        public int getSortedIndex(System.Windows.Forms.TreeNode nodCurNode, string strGroupName, bool blnComputer)
        {
            int intIndex = 0;

            try
            {
                if (!(nodCurNode == null))
                {
                    // blnComputer true searches only leaves, defaulting to the end of the children.
                    // False searches only groups, meaning image 1. The result is the index of the
                    // first matching child whose text sorts after strGroupName. Example for a
                    // leaf: with Accounts, PC-01 and PC-09, inserting PC-05 returns 2, the index
                    // of PC-09.
                    if (blnComputer == true)
                    {
                        intIndex = nodCurNode.GetNodeCount(false);
                        foreach (System.Windows.Forms.TreeNode nodSubNode in nodCurNode.Nodes)
                        {
                            if (nodSubNode.ImageIndex == 3 | nodSubNode.ImageIndex == 4)
                            {
                                // string.CompareTo uses the current culture, so the placement
                                // follows culture-aware ordering rather than raw character codes.
                                if (nodSubNode.Text.CompareTo(strGroupName) > 0)
                                {
                                    intIndex = nodSubNode.Index;
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {
                        intIndex = getFirstSystemIndex(nodCurNode);
                        foreach (System.Windows.Forms.TreeNode nodChildNode in nodCurNode.Nodes)
                        {
                            if (nodChildNode.ImageIndex == 1)
                            {
                                if ((nodChildNode.Text.CompareTo(strGroupName)) > 0)
                                {
                                    intIndex = nodChildNode.Index;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            return intIndex;
        }

        /// <summary>
        /// Returns an open reader over GET_COMPUTER_ONLY for one computer id. With
        /// CommandBehavior.CloseConnection, the caller owns the reader, and closing it also closes
        /// the connection; nothing here closes it on success.
        /// </summary>
        public FbDataReader GetOneSystem(string SysID)
        {
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbDataReader sqlDr = null;
            FbParameter prmObj = new FbParameter("@COMPUTERID", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("GET_COMPUTER_ONLY", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmObj);

                // The id is trimmed and passed as a string into the Integer parameter, matching
                // the Tag text stored by the loaders.
                prmObj.Value = SysID.Trim();

                sqlDr = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection);

            }
            catch (Exception Ex)
            {
                // On failure, the reader and connection are released here in the catch, because
                // the finally below does not close them.
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }
                // close the connection
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                sqlCmd = null;
                sqlConn = null;
                prmObj = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                prmObj = null;
                sqlCmd = null;
            }
            // return data reader
            return sqlDr;
        }

        /// <summary>
        /// User counterpart of GetOneSystem over GET_USER_ONLY; SysID carries a user id here. The
        /// caller must close the returned reader to release the connection.
        /// </summary>
        public FbDataReader GetOneUser(string SysID)
        {
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbDataReader sqlDr = null;
            FbParameter prmObj = new FbParameter("@USER_ID", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("GET_USER_ONLY", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmObj);

                prmObj.Value = SysID.Trim();

                sqlDr = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection);

            }
            catch (Exception Ex)
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }
                // close the connection
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                sqlCmd = null;
                sqlConn = null;
                prmObj = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                prmObj = null;
                sqlCmd = null;
            }
            // return data reader
            return sqlDr;
        }

        /// <summary>
        /// get the contents of list await filling
        /// </summary>
        /// <param name="lvw">list where items are to be added</param>
        /// <param name="strGroupTag">group of the child item</param>
        public void FillList(System.Windows.Forms.ListView lvw, string strGroupTag)
        {
            FillList(lvw, strGroupTag, "");
        }

        // gets the data for filling listview
        public void FillList(System.Windows.Forms.ListView lvw, string strGroupTag, string strSysTag)
        {
            // Fills lvw in one of two ways: with the single item strSysTag when it is non-empty,
            // or else with the subgroups and leaves of strGroupTag. Rows use six columns: name,
            // computer name(s), group, IP, login description or connection status, and internet
            // status. Every reader opened along the way is closed in finally.
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbCommand sqlCmd1 = null;
            FbDataReader sqlDr = null;
            FbDataReader sqlDr1 = null;
            FbDataReader sqlDr2 = null;
            System.Windows.Forms.ListViewItem lviCur = null;
            System.Windows.Forms.ListViewItem lviCur1 = null;
            int intImage = 0;
            ListViewColumnSorter lvwColumnSorter = null;

            FbParameter prmGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmSorted = new FbParameter("@SORTED", FbDbType.SmallInt);
            FbParameter prmParent = new FbParameter("@PARENT_ID", FbDbType.Integer);
            FbParameter prmOperator = new FbParameter("@OPERATOR_ID", FbDbType.Integer);

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                // sqlCmd1 lists the group's leaves: GET_USERS in user mode (1) and GET_COMPUTERS
                // otherwise. Its SORTED value is fixed at 0 below, so leaf order comes from the
                // procedure and the column sorter, not from the tree's sort flag.
                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    sqlCmd1 = new FbCommand("GET_USERS", sqlConn);
                }
                else
                {
                    sqlCmd1 = new FbCommand("GET_COMPUTERS", sqlConn);
                }
                sqlCmd1.CommandType = CommandType.StoredProcedure;
                sqlCmd1.Parameters.Add(prmGroup);
                sqlCmd1.Parameters.Add(prmSorted);

                prmSorted.Value = 0;

                // sqlCmd lists subgroups. Role 1 with a nonzero operator gets the
                // operator-specific procedures, and every role other than 1 gets
                // SP_GET_GROUPSOFPARENT.
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    if (comn.config.g_INTOPERATOR != 0)
                    {
                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            sqlCmd = new FbCommand("SP_GET_GROUPSOFOPERATOR_USER", sqlConn);
                        }
                        else
                        {
                            sqlCmd = new FbCommand("SP_GET_GROUPSOFOPERATOR", sqlConn);
                        }
                        sqlCmd.CommandType = CommandType.StoredProcedure;
                        sqlCmd.Parameters.Add(prmParent);
                        sqlCmd.Parameters.Add(prmOperator);
                        sqlCmd.Parameters.Add("@SORTED", FbDbType.SmallInt).Value = 0;


                        prmParent.Value = strGroupTag.Trim();
                        prmOperator.Value = comn.config.g_INTOPERATOR;
                    }
                }
                else
                {
                    sqlCmd = new FbCommand("SP_GET_GROUPSOFPARENT", sqlConn);
                    sqlCmd.CommandType = CommandType.StoredProcedure;
                    sqlCmd.Parameters.Add(prmParent);
                    sqlCmd.Parameters.Add("@SORTED", FbDbType.SmallInt).Value = 0;

                    prmParent.Value = strGroupTag.Trim();
                }
                // lvw must already hold a ListViewColumnSorter as its ListViewItemSorter, because
                // it is re-attached at the end. Detaching it meanwhile keeps the list from
                // re-sorting on every Add.
                lvwColumnSorter = (ListViewColumnSorter)(lvw.ListViewItemSorter);
                lvw.ListViewItemSorter = null;
                lvw.Items.Clear();

                // A non-empty strSysTag shows just that one item, and strGroupTag plays no part in
                // what is listed.
                if (strSysTag != "")
                {
                    if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                    {
                        // GetOneUser opens its own connection for this reader, separate from
                        // sqlConn.
                        sqlDr2 = GetOneUser(strSysTag.Trim());
                        while (sqlDr2.Read())
                        {
                            if (Convert.ToInt32(sqlDr2["LOGIN_COUNT"]) > 0)
                            {
                                intImage = 3;
                            }
                            else
                            {
                                intImage = 4;
                            }

                            lviCur = lvw.Items.Add(sqlDr2["USER_NAME"].ToString(), intImage);

                            // User rows take the caller's strSysTag as Tag, while computer rows
                            // below take COMPUTER_ID from the row.
                            lviCur.Tag = strSysTag;
                            //Col 1
                            lviCur.SubItems.Add(sqlDr2["COMPUTER_NAMES"].ToString());
                            //Col 2
                            lviCur.SubItems.Add(sqlDr2["GROUPNAME"].ToString());
                            //Col 3 
                            lviCur.SubItems.Add(sqlDr2["IPADDRESSES"].ToString());
                            //Col 4
                            lviCur.SubItems.Add(sqlDr2["LOGIN_DESCRIPTION"].ToString());
                            //Col 5
                            lviCur.SubItems.Add(sqlDr2["INTERNET_STATUS"].ToString());

                        }
                        // Closing this reader also closes the connection GetOneUser opened for it.
                        sqlDr2.Close();

                    }
                    else
                    {
                        sqlDr1 = GetOneSystem(strSysTag.Trim());
                        while (sqlDr1.Read())
                        {
                            if (Convert.ToInt32(sqlDr1["CONNECTION_STATUS"]) == 1)
                            {
                                intImage = 3;
                            }
                            else
                            {
                                intImage = 4;
                            }

                            lviCur = lvw.Items.Add(sqlDr1["ALIAS"].ToString(), intImage);

                            lviCur.Tag = sqlDr1["COMPUTER_ID"].ToString();
                            //Col 1
                            lviCur.SubItems.Add(sqlDr1["COMPUTER_NAME"].ToString());
                            //Col 2
                            lviCur.SubItems.Add(sqlDr1["GROUPNAME"].ToString());
                            //Col 3 
                            lviCur.SubItems.Add(sqlDr1["IP_ADDRESS"].ToString());

                            //Col 4
                            lviCur.SubItems.Add(sqlDr1["CONNECTIONSTATUS"].ToString());
                            //Col 5
                            lviCur.SubItems.Add(sqlDr1["INTERNET_STATUS"].ToString());
                        }
                        sqlDr1.Close();

                    }

                }
                else
                {

                    // Subgroup rows are listed only when the role is not 1.
                    if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.SUPERVISOR)
                    {

                        sqlDr = sqlCmd.ExecuteReader();
                        while (sqlDr.Read())
                        {

                            // Groups get image 1, the value getSortedIndex treats as a group. Only
                            // PARENT is filled; the other columns are blank, so the row has as
                            // many cells as a leaf row.
                            lviCur1 = lvw.Items.Add(sqlDr["GROUP_NAME"].ToString(), 1);
                            lviCur1.Tag = sqlDr["GROUP_ID"].ToString();
                            //Col 1 -- description 
                            lviCur1.SubItems.Add("");
                            //Col 2 -- pasrent
                            lviCur1.SubItems.Add(sqlDr["PARENT"].ToString());
                            //Col 3 -- IP 
                            lviCur1.SubItems.Add("");
                            //Col 4 connection status
                            lviCur1.SubItems.Add("");
                            //Col 5 -- internet statys
                            lviCur1.SubItems.Add("");
                            lviCur1.SubItems.Add("");
                        }
                        sqlDr.Close();
                    }
                    // Leaves are listed unless the group id is 0. The id comes from the trimmed
                    // tag, so a non-numeric tag throws, which is logged and rethrown.
                    prmGroup.Value = strGroupTag.Trim();

                    if (Convert.ToInt32(prmGroup.Value) != 0)
                    {
                        // For the group with id 1, roles other than 0 and -1 see its leaves only
                        // when allowOperation(g_INTOPERATOR, OP_ALL) returns true. Otherwise the list
                        // holds just the subgroup rows.
                        if (Convert.ToInt32(prmGroup.Value) == 1 & comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & comn.config.g_INTUSERROLE != -1)
                        {
                            operations clsOprs = new operations();
                            if (clsOprs.allowOperation(comn.config.g_INTOPERATOR, (int)operations.OPERATIONS.OP_ALL))
                            {

                                sqlDr1 = sqlCmd1.ExecuteReader();

                                if (!(sqlDr1 == null))
                                {
                                    while (sqlDr1.Read())
                                    {
                                        // The mode picks the columns for each row. User rows show
                                        // COMPUTER_NAMES, IPADDRESSES and LOGIN_DESCRIPTION, while
                                        // computer rows show COMPUTER_NAME, IP_ADDRESS and
                                        // CONNECTIONSTATUS.
                                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                                        {
                                            if (Convert.ToInt32(sqlDr1["LOGIN_COUNT"]) > 0)
                                            {
                                                intImage = 3;
                                            }
                                            else
                                            {
                                                intImage = 4;
                                            }

                                            lviCur = lvw.Items.Add(sqlDr1["USER_NAME"].ToString(), intImage);

                                            lviCur.Tag = sqlDr1["USER_ID"].ToString();

                                            //Col 1
                                            lviCur.SubItems.Add(sqlDr1["COMPUTER_NAMES"].ToString());
                                            //Col 2
                                            lviCur.SubItems.Add(sqlDr1["GROUPNAME"].ToString());
                                            //Col 3 
                                            lviCur.SubItems.Add(sqlDr1["IPADDRESSES"].ToString());
                                            //Col 4
                                            lviCur.SubItems.Add(sqlDr1["LOGIN_DESCRIPTION"].ToString());
                                            //Col 5
                                            lviCur.SubItems.Add(sqlDr1["INTERNET_STATUS"].ToString());

                                        }
                                        else
                                        {

                                            if (Convert.ToInt32(sqlDr1["CONNECTION_STATUS"]) == 1)
                                            {
                                                intImage = 3;
                                            }
                                            else
                                            {
                                                intImage = 4;
                                            }

                                            lviCur = lvw.Items.Add(sqlDr1["ALIAS"].ToString(), intImage);

                                            lviCur.Tag = sqlDr1["COMPUTER_ID"].ToString();
                                            //Col 1
                                            lviCur.SubItems.Add(sqlDr1["COMPUTER_NAME"].ToString());
                                            //Col 2
                                            lviCur.SubItems.Add(sqlDr1["GROUPNAME"].ToString());
                                            //Col 3 
                                            lviCur.SubItems.Add(sqlDr1["IP_ADDRESS"].ToString());

                                            //Col 4
                                            lviCur.SubItems.Add(sqlDr1["CONNECTIONSTATUS"].ToString());
                                            //Col 5
                                            lviCur.SubItems.Add(sqlDr1["INTERNET_STATUS"].ToString());
                                        }
                                    }

                                    // close the data reader
                                    sqlDr1.Close();
                                }
                            }
                            clsOprs = null;
                        }
                        else
                        {
                            // Every other nonzero group, and the group with id 1 for roles 0 and
                            // -1, lists its leaves without a permission check, using the same row
                            // layout as above.
                            sqlDr1 = sqlCmd1.ExecuteReader();

                            if (!(sqlDr1 == null))
                            {
                                while (sqlDr1.Read())
                                {
                                    if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                                    {
                                        if (Convert.ToInt32(sqlDr1["LOGIN_COUNT"]) > 0)
                                        {
                                            intImage = 3;
                                        }
                                        else
                                        {
                                            intImage = 4;
                                        }

                                        lviCur = lvw.Items.Add(sqlDr1["USER_NAME"].ToString(), intImage);

                                        lviCur.Tag = sqlDr1["USER_ID"].ToString();

                                        //Col 1
                                        lviCur.SubItems.Add(sqlDr1["COMPUTER_NAMES"].ToString());
                                        //Col 2
                                        lviCur.SubItems.Add(sqlDr1["GROUPNAME"].ToString());
                                        //Col 3 
                                        lviCur.SubItems.Add(sqlDr1["IPADDRESSES"].ToString());
                                        //Col 4
                                        lviCur.SubItems.Add(sqlDr1["LOGIN_DESCRIPTION"].ToString());
                                        //Col 5
                                        lviCur.SubItems.Add(sqlDr1["INTERNET_STATUS"].ToString());

                                    }
                                    else
                                    {

                                        if (Convert.ToInt32(sqlDr1["CONNECTION_STATUS"]) == 1)
                                        {
                                            intImage = 3;
                                        }
                                        else
                                        {
                                            intImage = 4;
                                        }

                                        lviCur = lvw.Items.Add(sqlDr1["ALIAS"].ToString(), intImage);

                                        lviCur.Tag = sqlDr1["COMPUTER_ID"].ToString();
                                        //Col 1
                                        lviCur.SubItems.Add(sqlDr1["COMPUTER_NAME"].ToString());
                                        //Col 2
                                        lviCur.SubItems.Add(sqlDr1["GROUPNAME"].ToString());
                                        //Col 3 
                                        lviCur.SubItems.Add(sqlDr1["IP_ADDRESS"].ToString());

                                        //Col 4
                                        lviCur.SubItems.Add(sqlDr1["CONNECTIONSTATUS"].ToString());
                                        //Col 5
                                        lviCur.SubItems.Add(sqlDr1["INTERNET_STATUS"].ToString());
                                    }
                                }

                                // close the data reader
                                sqlDr1.Close();
                            }
                        }
                    }
                }
                // Re-attaching with Order None leaves the rows in the order the procedures
                // returned them.
                lvwColumnSorter.Order = SortOrder.None;
                lvw.ListViewItemSorter = lvwColumnSorter;
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }

                if (!(sqlDr1 == null))
                {
                    if (!(sqlDr1.IsClosed))
                    {
                        sqlDr1.Close();
                    }
                    sqlDr1 = null;
                }

                if (!(sqlDr2 == null))
                {
                    if (!(sqlDr2.IsClosed))
                    {
                        sqlDr2.Close();
                    }
                    sqlDr2 = null;
                }

                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd1 != null) sqlCmd1.Dispose();
                prmGroup = null;
                prmParent = null;
                prmOperator = null;



                sqlCmd1 = null;
                sqlCmd = null;
                sqlDr = null;
                prmSorted = null;
                sqlDr1 = null;
                sqlDr2 = null;


            }
        }

        /// <summary>
        /// Reads LOGIN_COUNT for one user through GetOneUser. If several rows come back, the last
        /// one wins; if none come back, the result stays 0. Closing the reader also releases the
        /// connection GetOneUser opened.
        /// </summary>
        public int getUserLoginCount(int intUser)
        {
            FbDataReader sqlDr = null;
            int returnValue = 0;
            try
            {

                sqlDr = GetOneUser(intUser.ToString());
                if (!(sqlDr == null))
                {
                    while (sqlDr.Read())
                    {
                        returnValue = Convert.ToInt32(sqlDr["LOGIN_COUNT"]);
                    }

                    // close the data reader
                    sqlDr.Close();
                }


            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }
            }

            return returnValue;
        }


        // get the no of child items
        public int GetChildItemCount(string strGroupTag)
        {
            // Asks GET_ITEMCOUNT for the number of items under strGroupTag. Any failure, including
            // a non-numeric tag or a connection error, yields -1 instead of an exception.
            FbCommand sqlCmd = null;
            FbConnection sqlConn = null;
            FbParameter prmGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmParent = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbParameter prmCount = new FbParameter("@ITEM_COUNT", FbDbType.Integer);
            int intChildCount = 0;
            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("GET_ITEMCOUNT", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                prmCount.Direction = ParameterDirection.Output;
                sqlCmd.Parameters.Add(prmGroup);
                sqlCmd.Parameters.Add(prmParent);
                sqlCmd.Parameters.Add(prmCount);


                prmGroup.Value = strGroupTag.Trim();
                // Role 1 sends g_INTOPERATOR as OPERATOR_ID, and every other role sends 0.
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    prmParent.Value = comn.config.g_INTOPERATOR;
                }
                else
                {
                    prmParent.Value = 0;
                }
                sqlCmd.ExecuteNonQuery();
                // An unboxing cast: ITEM_COUNT must come back as an int, otherwise the catch sets
                // -1.
                intChildCount = (int)prmCount.Value;
            }
            catch (Exception)
            {
                intChildCount = -1;
            }
            finally
            {
                if (sqlConn != null)
                {
                    sqlConn.Close();
                    sqlConn.Dispose();
                }
                if (sqlCmd != null)
                {
                    sqlCmd.Dispose();
                }
                sqlConn = null;
                sqlCmd = null;
                prmGroup = null;
                prmCount = null;

            }
            return intChildCount;
        }

        /// <summary>
        /// Depth-first check for a user anywhere in the subtree of group intParent. It first asks
        /// GET_GROUP_USERCOUNT for the group's own users, then walks the child groups and recurses,
        /// stopping at the first hit. Example: group 5 has no users but its child 7 has 2. The
        /// count for 5 is 0, so child 7 is read, UserExists(7) sees 2 and returns true, and so does
        /// the call for 5.
        /// </summary>
        public bool UserExists(int intParent)
        {
            bool blnDataExists = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbDataReader sqlDr = null;
            int intChildGroup = 0;

            FbParameter prmGroup = new FbParameter("@PARENT_ID", FbDbType.Integer);
            FbParameter prmSorted = new FbParameter("@SORTED", FbDbType.Integer);

            try
            {
                // A count of -1 from a failed query is not above 0, so the walk carries on into
                // the subgroups instead of reporting a user.
                if (GetGroupUserCount(intParent.ToString()) > 0)
                {
                    return true;
                }

                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("SP_GET_GROUPSOFPARENT", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmGroup);
                sqlCmd.Parameters.Add(prmSorted);


                prmSorted.Value = 0;
                prmGroup.Value = intParent;

                // Each recursion level opens its own connection and keeps its reader open while
                // deeper calls run, so the number of open connections grows with the nesting
                // depth.
                sqlDr = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection);
                while (sqlDr.Read())
                {
                    intChildGroup = Convert.ToInt32(sqlDr["GROUP_ID"]);

                    // The recursive call catches its own exceptions and returns false, so a
                    // failure deep in the tree only stops that branch.
                    if (UserExists(intChildGroup) == true)
                    {
                        blnDataExists = true;
                        break;
                    }
                }

                //close the data reader
                sqlDr.Close();
            }
            catch (Exception)
            {
                // Any exception at this level makes the result false rather than propagating to
                // deleteGroup.
                blnDataExists = false;
            }
            finally
            {
                // close the connection
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                }
                if (!(sqlConn == null))
                {
                    sqlConn.Close();
                    sqlConn.Dispose();
                    if (sqlCmd != null) sqlCmd.Dispose();
                }

                sqlConn = null;
                sqlCmd = null;
                sqlDr = null;
                prmGroup = null;
                prmSorted = null;
            }
            return blnDataExists;
        }

        /// <summary>
        /// Computer-mode twin of UserExists. It asks GET_GROUP_COMPUTERCOUNT about the group
        /// itself, then makes the same depth-first walk over SP_GET_GROUPSOFPARENT. It returns true
        /// on the first group holding a computer, and false when none is found or an exception
        /// occurs.
        /// </summary>
        public bool ComputerExists(int intParent)
        {
            bool blnDataExists = false;
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbDataReader sqlDr = null;
            int intChildGroup = 0;

            FbParameter prmGroup = new FbParameter("@PARENT_ID", FbDbType.Integer);
            FbParameter prmSorted = new FbParameter("@SORTED", FbDbType.Integer);

            try
            {
                if (GetGroupComputerCount(intParent.ToString()) > 0)
                {
                    return true;
                }

                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("SP_GET_GROUPSOFPARENT", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmGroup);
                sqlCmd.Parameters.Add(prmSorted);


                prmSorted.Value = 0;
                prmGroup.Value = intParent;

                sqlDr = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection);
                while (sqlDr.Read())
                {
                    intChildGroup = Convert.ToInt32(sqlDr["GROUP_ID"]);

                    if (ComputerExists(intChildGroup) == true)
                    {
                        blnDataExists = true;
                        break;
                    }
                }

                //close the data reader
                sqlDr.Close();
            }
            catch (Exception)
            {
                blnDataExists = false;
            }
            finally
            {
                // close the connection
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                }
                if (!(sqlConn == null))
                {
                    sqlConn.Close();
                    sqlConn.Dispose();
                    if (sqlCmd != null) sqlCmd.Dispose();
                }

                sqlConn = null;
                sqlCmd = null;
                sqlDr = null;
                prmGroup = null;
                prmSorted = null;
            }
            return blnDataExists;
        }

        /// <summary>
        /// Returns the user count of one group from GET_GROUP_USERCOUNT's scalar result, or -1 on
        /// any failure. It does not recurse; UserExists supplies the walk over subgroups.
        /// </summary>
        public int GetGroupUserCount(string strGroupTag)
        {
            FbCommand sqlCmd = null;
            FbConnection sqlConn = null;
            FbParameter prmGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);

            int intChildCount = 0;
            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("GET_GROUP_USERCOUNT", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmGroup);

                prmGroup.Value = strGroupTag.Trim();

                // Convert.ToInt32 accepts any numeric scalar type, and a null result converts to
                // 0.
                intChildCount = Convert.ToInt32(sqlCmd.ExecuteScalar());

            }
            catch (Exception)
            {
                intChildCount = -1;
            }
            finally
            {
                // close the connection
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmGroup = null;
                sqlConn = null;
                sqlCmd = null;
            }

            //return count
            return intChildCount;
        }

        /// <summary>
        /// Computer counterpart of GetGroupUserCount, using GET_GROUP_COMPUTERCOUNT, with -1 on any
        /// failure.
        /// </summary>
        public int GetGroupComputerCount(string strGroupTag)
        {
            int intChildCount = 0;
            FbCommand sqlCmd = null;
            FbConnection sqlConn = null;
            FbParameter prmGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);
            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("GET_GROUP_COMPUTERCOUNT", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmGroup);

                prmGroup.Value = strGroupTag.Trim();

                // An unboxing cast, so a scalar of any type other than int, or a null, ends in the
                // catch and returns -1.
                intChildCount = (int)sqlCmd.ExecuteScalar();

            }
            catch (Exception)
            {
                intChildCount = -1;
            }
            finally
            {
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                prmGroup = null;
                sqlConn = null;
                sqlCmd = null;
            }

            //return count
            return intChildCount;
        }

        /// <summary>
        /// Get the computer name using the given computer id
        /// </summary>
        /// <param name="strCompId">Computer id</param>
        public string GetComputerName(string strCompId)
        {
            FbParameter prmCompId = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
            FbCommand sqlCmd = null;
            FbConnection sqlConn = null;
            string returnValue = null;

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("GET_COMPUTER_NAME", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmCompId);

                // The id string is passed as given, without the Trim most other lookups apply.
                prmCompId.Value = strCompId;

                // A null scalar makes ToString throw, and the catch turns that into an empty
                // string, as it does for every other failure.
                returnValue = sqlCmd.ExecuteScalar().ToString();
            }

            catch (Exception)
            {
                returnValue = "";
            }
            finally
            {
                // close the connection
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                sqlConn = null;
                sqlCmd = null;

                prmCompId = null;



            }


            return returnValue;
        }



        /// <summary>
        /// Asks CHK_USERNAME how many users already have the name strUser.
        /// </summary>
        public bool checkUserName(string strUser)
        {
            FbParameter prmUser = new FbParameter("@USER_NAME", FbDbType.VarChar, 50);
            FbCommand sqlCmd = null;
            FbConnection sqlConn = null;
            int intCount = 0;
            bool blnOk = true;
            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("CHK_USERNAME", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmUser);

                prmUser.Value = strUser;

                // Any count above 0, for example 1, clears blnOk. Errors are logged and rethrown
                // rather than reported as a taken name.
                intCount = Convert.ToInt32(sqlCmd.ExecuteScalar());
                if (intCount > 0)
                {
                    blnOk = false;
                }
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                // close the connection
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                sqlConn = null;
                sqlCmd = null;

                prmUser = null;



            }

            // return true when the user name is not in use
            return blnOk;
        }

        /// <summary>
        /// User counterpart of GetComputerName through GET_USER_NAME; strCompId carries a user id
        /// here. Any failure or null result returns an empty string.
        /// </summary>
        public string GetUserName(string strCompId)
        {
            FbParameter prmUserId = new FbParameter("@USER_ID", FbDbType.Integer);
            FbCommand sqlCmd = null;
            FbConnection sqlConn = null;
            string returnValue = null;

            try
            {
                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("GET_USER_NAME", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmUserId);

                prmUserId.Value = strCompId;

                returnValue = sqlCmd.ExecuteScalar().ToString();
            }

            catch (Exception)
            {
                returnValue = "";
            }
            finally
            {
                // close the connection
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                sqlConn = null;
                sqlCmd = null;

                prmUserId = null;
            }


            return returnValue;
        }
        public void getNodeContents(System.Windows.Forms.TreeNode nodMyNode, bool blnSort)
        {
            // Delegates to the connection overload with no connection supplied.
            getNodeContents(nodMyNode, blnSort, null);
        }
        /// <summary>
        /// Returns an open reader from GET_COMPUTER_USERS_DISCONNECTED for one computer id. As with
        /// GetOneSystem, the caller owns the reader, and closing it closes the connection. On
        /// failure, everything is released in the catch and the exception is rethrown.
        /// </summary>
        public FbDataReader getComputerUsersDisconnected(int intConmputer)
        {
            FbConnection sqlConn = null;
            FbCommand sqlCmd = null;
            FbParameter prmComputer = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
            FbDataReader sqlDr = null;

            try
            {

                sqlConn = new FbConnection(bConnection.connectionString);
                sqlConn.Open();

                sqlCmd = new FbCommand("GET_COMPUTER_USERS_DISCONNECTED", sqlConn);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmComputer);

                prmComputer.Value = intConmputer;

                sqlDr = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception Ex)
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }
                // close the connection
                sqlConn.Close();
                sqlConn.Dispose();
                if (sqlCmd != null) sqlCmd.Dispose();
                sqlCmd = null;
                sqlConn = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {

                sqlCmd = null;
                prmComputer = null;
            }
            // return data reader
            return sqlDr;
        }

        /// <summary>
        /// Builds the full computer tree below nodMyNode. Every child group from
        /// SP_GET_GROUPSOFPARENT is added and filled recursively before any of nodMyNode's own
        /// computers come from GET_COMPUTERS. That order keeps each parent's groups ahead of its
        /// leaves, which getFirstSystemIndex relies on. All levels share the connection Con.
        /// </summary>
        public void getNodeContents(System.Windows.Forms.TreeNode nodMyNode, bool blnSort, FbConnection Con)
        {
            FbCommand sqlCmd = null;
            FbCommand sqlCmd1 = null;
            FbDataReader sqlDr = null;
            FbDataReader sqlDr1 = null;
            System.Windows.Forms.TreeNode nodChild = null;
            int intImage = 0;

            FbParameter prmnodeIdp = new FbParameter("@PARENT_ID", FbDbType.Integer);
            FbParameter prmnodeId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmsorted = new FbParameter("@SORTED", FbDbType.Integer);

            try
            {
                sqlCmd = new FbCommand("SP_GET_GROUPSOFPARENT", Con);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmnodeIdp);
                sqlCmd.Parameters.Add(prmsorted);

                sqlCmd1 = new FbCommand("GET_COMPUTERS", Con);
                sqlCmd1.CommandType = CommandType.StoredProcedure;
                sqlCmd1.Parameters.Add(prmnodeId);
                sqlCmd1.Parameters.Add("@SORTED", FbDbType.Integer).Value = blnSort ? 1 : 0;


                prmnodeIdp.Value = nodMyNode.Tag;
                if (blnSort == true)
                {
                    prmsorted.Value = 1;
                }
                else
                {
                    prmsorted.Value = 0;
                }

                // The group reader stays open across the recursive calls, so at the deepest point
                // one reader per nesting level is open on Con.
                sqlDr = sqlCmd.ExecuteReader();

                while (sqlDr.Read())
                {
                    prmnodeId.Value = sqlDr["GROUP_ID"];

                    nodChild = new System.Windows.Forms.TreeNode(sqlDr["GROUP_NAME"].ToString(), 1, 2);
                    // Tags are trimmed strings, matching the root loader and the form the edit and
                    // delete methods convert back to an int.
                    nodChild.Tag = Convert.ToString(sqlDr["GROUP_ID"]).Trim();
                    nodMyNode.Nodes.Add(nodChild);
                    //Recursive function to return the child nodes of this group
                    getNodeContents(nodChild, blnSort, Con);
                }
                sqlDr.Close();

                // Set to nodMyNode's own id just before the computer query, so only computers
                // placed directly in this group are listed here. Computers in subgroups were added
                // by the recursive calls.
                prmnodeId.Value = nodMyNode.Tag;
                sqlDr1 = sqlCmd1.ExecuteReader();
                while (sqlDr1.Read())
                {
                    // CONNECTION_STATUS 1 gives image 3, and anything else gives image 4, the same
                    // rule used by the operator loader and FillList.
                    if (Convert.ToInt32(sqlDr1["CONNECTION_STATUS"]) == 1)
                    {
                        intImage = 3;
                    }
                    else
                    {
                        intImage = 4;
                    }
                    nodChild = new System.Windows.Forms.TreeNode(sqlDr1["ALIAS"].ToString(), intImage, intImage);
                    nodChild.Tag = Convert.ToString(sqlDr1["COMPUTER_ID"]).Trim();
                    nodMyNode.Nodes.Add(nodChild);
                }
                sqlDr1.Close();
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }
                if (!(sqlDr1 == null))
                {
                    if (!(sqlDr1.IsClosed))
                    {
                        sqlDr1.Close();
                    }
                    sqlDr1 = null;
                }

                sqlCmd.Dispose();
                nodChild = null;
                sqlCmd = null;
                prmnodeId = null;
                prmsorted = null;
                prmnodeIdp = null;
                prmsorted = null;
                sqlDr = null;
                sqlCmd1 = null;
                sqlDr1 = null;
            }
        }


        public void getUserNodeContents(System.Windows.Forms.TreeNode nodMyNode, bool blnSort)
        {

            getUserNodeContents(nodMyNode, blnSort, null);
        }

        /// <summary>
        /// User-mode twin of getNodeContents. It makes the same depth-first walk over child groups,
        /// then calls GET_USERS for the group's own users, with image 3 for a positive LOGIN_COUNT
        /// and 4 otherwise.
        /// </summary>
        public void getUserNodeContents(System.Windows.Forms.TreeNode nodMyNode, bool blnSort, FbConnection Con)
        {
            FbCommand sqlCmd = null;
            FbCommand sqlCmd1 = null;
            FbDataReader sqlDr = null;
            FbDataReader sqlDr1 = null;
            System.Windows.Forms.TreeNode nodChild = null;
            int intImage = 0;

            FbParameter prmnodeIdp = new FbParameter("@PARENT_ID", FbDbType.Integer);
            FbParameter prmnodeId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter prmsorted = new FbParameter("@SORTED", FbDbType.Integer);

            try
            {


                sqlCmd = new FbCommand("SP_GET_GROUPSOFPARENT", Con);
                sqlCmd.CommandType = CommandType.StoredProcedure;
                sqlCmd.Parameters.Add(prmnodeIdp);
                sqlCmd.Parameters.Add(prmsorted);

                sqlCmd1 = new FbCommand("GET_USERS", Con);
                sqlCmd1.CommandType = CommandType.StoredProcedure;
                sqlCmd1.Parameters.Add(prmnodeId);
                sqlCmd1.Parameters.Add("@SORTED", FbDbType.Integer).Value = blnSort ? 1 : 0;


                prmnodeIdp.Value = nodMyNode.Tag;
                if (blnSort == true)
                {
                    prmsorted.Value = 1;
                }
                else
                {
                    prmsorted.Value = 0;
                }

                sqlDr = sqlCmd.ExecuteReader();

                // Child groups are added and filled one at a time, so a group's whole subtree is
                // built before its next sibling group is read.
                while (sqlDr.Read())
                {
                    prmnodeId.Value = sqlDr["GROUP_ID"];

                    nodChild = new System.Windows.Forms.TreeNode(sqlDr["GROUP_NAME"].ToString(), 1, 2);
                    nodChild.Tag = Convert.ToString(sqlDr["GROUP_ID"]).Trim();
                    nodMyNode.Nodes.Add(nodChild);
                    //Recursive function to return the child nodes of this group
                    getUserNodeContents(nodChild, blnSort, Con);
                }
                sqlDr.Close();

                // Reset to this group's id so GET_USERS returns only the users placed directly in
                // it.
                prmnodeId.Value = nodMyNode.Tag;
                sqlDr1 = sqlCmd1.ExecuteReader();
                while (sqlDr1.Read())
                {
                    if (Convert.ToInt32(sqlDr1["LOGIN_COUNT"]) > 0)
                    {
                        intImage = 3;
                    }
                    else
                    {
                        intImage = 4;
                    }
                    nodChild = new System.Windows.Forms.TreeNode(sqlDr1["USER_NAME"].ToString(), intImage, intImage);
                    nodChild.Tag = Convert.ToString(sqlDr1["USER_ID"]).Trim();
                    nodMyNode.Nodes.Add(nodChild);
                }
                sqlDr1.Close();
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + System.Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
            finally
            {
                if (!(sqlDr == null))
                {
                    if (!(sqlDr.IsClosed))
                    {
                        sqlDr.Close();
                    }
                    sqlDr = null;
                }
                if (!(sqlDr1 == null))
                {
                    if (!(sqlDr1.IsClosed))
                    {
                        sqlDr1.Close();
                    }
                    sqlDr1 = null;
                }

                sqlCmd.Dispose();
                nodChild = null;
                sqlCmd = null;
                prmnodeId = null;
                prmsorted = null;
                prmnodeIdp = null;
                prmsorted = null;
                sqlDr = null;
                sqlCmd1 = null;
                sqlDr1 = null;
            }
        }

        /// <summary>
        /// Accepts names of up to 30 characters: 30 gives true and 31 gives false. An empty string
        /// passes, and a null strName throws on Length.
        /// </summary>
        public bool checkLabelLength(string strName)
        {
            if (strName.Length < 31)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Server mode as held in config.g_INTBCMODE (SETTINGS_TABLE.BC_SERVERMODE): 1 means the
        /// leaves are users.
        /// </summary>
        public enum OPMODE
        {
            bc_CLIENT = 1
        }
    }
}
