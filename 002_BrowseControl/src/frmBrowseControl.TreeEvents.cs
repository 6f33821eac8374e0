/*
 * Lets a user rename and move groups and computers in the console's tree view (tvwBC) and list
 * view (lvwBC), keeping both views and the stored data in step. Renames made in either view are
 * checked, saved through objNode, and then copied into the other view. A drag begins in ItemDrag,
 * is permitted or refused in DragEnter, is highlighted in DragOver, and is applied in DragDrop.
 * These handlers share the fields m_SelNode, blnDrag, nodMyNode, Cur and Cur2. Every handler logs
 * failures; most handlers also show them, and some refresh the whole console.
 */
namespace BrowseControl
{
	using System;
	using System.Drawing;
	using System.Data;
	using System.Data.SqlClient;
	using System.Windows.Forms;
	using System.DirectoryServices;
	using System.Net.Sockets;
	using System.Runtime.InteropServices;
	using Microsoft.Win32;
	using System.ServiceProcess;

	public partial class frmBrowseControl : System.Windows.Forms.Form
	{
		/// <summary>
		/// Works on the shared form instance comn.config.g_frmBC rather than on this, so it can be
		/// called without a form reference. It picks a branch by which control has focus. An image
		/// index of 3 or 4 marks a computer, and any other index is handled as a group. Exceptions
		/// are logged and then thrown again to the caller.
		/// </summary>
		public static void editItemName(String strName)
		{
			try
			{
				// List branch: renames the focused item, then finds the matching tree node by
				// searching from the root for the item's Tag, so both views show the same name.
				if(comn.config.g_frmBC.ActiveControl.Name=="lvwBC")
				{
					if(comn.config.g_frmBC.lvwBC.FocusedItem != null && strName.Trim()!="" )
					{
						comn.config.g_frmBC.lvwBC.FocusedItem.Text = strName.Trim();

						// A blank or whitespace-only name skips the whole list branch, so neither
						// view changes.
						if(comn.config.g_frmBC.lvwBC.FocusedItem.ImageIndex == 3 || comn.config.g_frmBC.lvwBC.FocusedItem.ImageIndex == 4)
							//edit the system name on the tree
							TreeSystemEdit(comn.config.g_frmBC.tvwBC.Nodes[0],strName.Trim(),comn.config.g_frmBC.lvwBC.FocusedItem.Tag.ToString());
						else
							//edit on the group name on the tree
							TreeGroupEdit(comn.config.g_frmBC.tvwBC.Nodes[0],strName.Trim(),comn.config.g_frmBC.lvwBC.FocusedItem.Tag.ToString());
					}
				}
				else if (comn.config.g_frmBC.ActiveControl.Name == "tvwBC")
				{
					// Tree branch for image index 0 or 1: renames the selected node, then writes
					// the new name into column 2 of every list row that has more than three
					// subitems.
					if (comn.config.g_frmBC.tvwBC.SelectedNode.ImageIndex == 1 || comn.config.g_frmBC.tvwBC.SelectedNode.ImageIndex == 0)
					{
						comn.config.g_frmBC.tvwBC.SelectedNode.Text=strName.Trim();

						foreach (ListViewItem myItem in comn.config.g_frmBC.lvwBC.Items)
						{
							if (myItem.SubItems.Count > 3)
							{
								myItem.SubItems[2].Text = strName.Trim();
							}
						}
						return;
					}
					else if (comn.config.g_frmBC.tvwBC.SelectedNode.ImageIndex == 3 || comn.config.g_frmBC.tvwBC.SelectedNode.ImageIndex == 4)
					{
						// Computer node branch: renames the node and overwrites column 0 (the item
						// text) of every row in the list, provided the trimmed name is not empty.
						if(strName.Trim() != "")
						{
							comn.config.g_frmBC.tvwBC.SelectedNode.Text=strName.Trim();

						foreach (ListViewItem myItem in comn.config.g_frmBC.lvwBC.Items)
						{
							if (myItem.SubItems.Count > 0)
							{
								myItem.SubItems[0].Text = strName.Trim();
							}
						}
					}
				}
				}
			}
			catch(Exception err)
			{
				// The log line starts with the exception's HRESULT, so entries can be matched to
				// the console-wide check for removed items.
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				throw(err);
			}
		}
		
		/// <summary>
		/// While blnDrag is set, a selection change only updates the toolbar. This lets DragOver
		/// highlight possible targets without reloading the list each time the hovered node
		/// changes.
		/// </summary>
		private void tvwBC_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			cls.operations objOP = new cls.operations();
            try
            {
                if (!blnDrag)
                {
                    selectedView(e.Node);
                }
                showToolbarItems();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + "\r\n" + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // This one HRESULT is treated as "item removed elsewhere": the user is told and
                // the console is refreshed. Any other error only shows its message.
                if (Marshal.GetHRForException(ex) == -2147467262)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                {
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
		}

		/// <summary>
		/// Checks a finished tree label edit in order: empty name, forbidden characters, then
		/// length. Each failed check cancels the edit and returns before any data is written.
		/// </summary>
		private void tvwBC_AfterLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
		{
			try
			{
				// A null label means the user left the edit without changing anything, so nothing
				// is done.
				if (e.Label!= null)
				{
					// check for empty name
					if (e.Label.Trim().Length == 0)
					{
						MessageBox.Show("Please enter a valid group/computer name...!",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
						e.CancelEdit=true;
						return;
					}

					// check for invalid characters
					if(e.Label.IndexOfAny(comn.config.g_anyOfGroup)!=-1)
					{
						// The characters listed in this text are only shown to the user; the set
						// actually rejected is comn.config.g_anyOfGroup.
						MessageBox.Show("Group/computer name contains characters which are not allowed...! Characters which are not allowed include `~!@%^&*©®\\|;:'<.>/?,\"",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
						e.CancelEdit=true;
						return;
					}

					// check for exceeding the characters
					if(!objNode.checkLabelLength(e.Label.Trim()))
					{
						// The length rule lives in objNode.checkLabelLength; this message only
						// reports it.
						MessageBox.Show("The group/gomputer name should be less than 30 characters...!",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
						e.CancelEdit=true;
						return;
					}

					// editing the group
					if (e.Node.ImageIndex!=3 && e.Node.ImageIndex!=4)
					{
						// database entry edit
						if(!objNode.editGroupName(e.Label.Trim(),e.Node.Tag.ToString()))
						{
							// editGroupName returning false is taken to mean that the name is a
							// duplicate.
							MessageBox.Show("The specified group name already exists...! Please enter a different group name.",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
							e.CancelEdit=true;
						}
						else
						{
							//edit the group name on the list
							editListGroupName(e.Label.Trim());
							// The edit is cancelled even on success so the control does not apply
							// the raw, untrimmed label. The trimmed text is then set by hand. For
							// example, "  Lab " is stored and shown as "Lab".
							e.CancelEdit=true;
							e.Node.Text=e.Label.Trim();
							tvwBC.Focus();
						}
					}
					// editing the system name
					else
					{
						// database entry edit
						if(!objNode.editSystemName(e.Label.Trim(),e.Node.Tag.ToString()))
						{
							MessageBox.Show("The specified computer already exists...!",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
							e.CancelEdit=true;
						}
						else
						{
							e.CancelEdit=true;
							e.Node.Text=e.Label.Trim();
							// After a computer rename, the list is reloaded for the node's parent
							// group with the renamed computer's tag passed in. This assumes the
							// computer node always has a parent.
							objNode.FillList(lvwBC,e.Node.Parent.Tag.ToString(),e.Node.Tag.ToString());
							tvwBC.Focus();
						}
					}
				}
			}
			catch(Exception err)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				if(Marshal.GetHRForException(err) == -2147467262)
				{
					MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
					menuRefresh();
				}
				else
				{
					MessageBox.Show(err.Message,comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
				}
			}
		}
		/// <summary>
		/// Runs before a tree label edit starts and blocks it by setting CancelEdit. Each check
		/// only sets the flag, so a later check never clears an earlier refusal.
		/// </summary>
		private void tvwBC_BeforeLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
		{
			try
			{
				// mode is client end , cnat edit computername
				if (comn.config.g_INTBCMODE == (int)cls.bcNode.OPMODE.bc_CLIENT)
				{
					// In client mode, computer nodes (image 3 or 4) can never be renamed, whatever
					// the user's role.
					if (e.Node.ImageIndex == 3 || e.Node.ImageIndex == 4)
					{
						e.CancelEdit = true;
						return;
					}
				}

				//this operation is applicable only for the Administrator,Supervisor
				if(comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR && comn.config.g_INTUSERROLE!=-1)
				{
					// Roles other than administrator and -1 need the modify permission for their
					// operator, and also the all-operations permission when editing the first
					// root.
					cls.operations objOP = new cls.operations();
					
					if(!objOP.allowOperation(comn.config.g_INTOPERATOR,(int)cls.operations.OPERATIONS.OP_MODIFY))
					{
						e.CancelEdit=true;
					}

					// dont allow supervisors to edit 'Tree'(coz, 'Tree' is readonly for group/comp rights)
					if(e.Node == tvwBC.Nodes[0] && !objOP.allowOperation(comn.config.g_INTOPERATOR,(int)cls.operations.OPERATIONS.OP_ALL))
					{
						e.CancelEdit=true;
					}

					objOP = null;
				}
			}
            catch (Exception err)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message + "\r\n" + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
		}
		
		#region tvwBC_EVENTS

		/// <summary>
		/// Completes a drag. It first restores the pre-drag selection and drag state, then
		/// validates the target. If the database move succeeds, it moves the node in the tree as
		/// well.
		/// </summary>
		private void tvwBC_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				// The selection is restored while blnDrag is still true, so AfterSelect does not
				// reload the list here. selectedView is called explicitly after a successful move.
				tvwBC.SelectedNode = m_SelNode;
				
				blnDrag = false;
				
				// Releases the native icon handles behind the drag cursors and clears the fields,
				// so each drag starts with new cursors.
				if(Cur != null)
				{
					DestroyIcon(Cur.Handle);
					Cur = null;
				}

				if (Cur2 != null)
				{
					DestroyIcon(Cur2.Handle);
					Cur2 = null;
				}
				
				nodMyNode = null;
				
				int i=0;

				// Only tree nodes, or arrays of list items stored under the format name
				// "System.Windows.Forms.ListViewItem()", are accepted. Any other payload is
				// ignored.
				if (!e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true) && !e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))
					return;
				
				TreeView tvwSender = (TreeView)sender ;
				
				// The mouse locations are relative to the screen, so they must be
				// converted to client coordinates
				Point targetPoint = tvwSender.PointToClient(new Point(e.X,e.Y));
				
				// Get The Tree Node and tree view Where the node is dropped
				TreeNode targetNode = tvwSender.GetNodeAt(targetPoint.X, targetPoint.Y);
				if (targetNode != null)
				{
					
					// A supervisor dropping onto a node whose Tag converts to 1 also needs the
					// all-operations permission.
					if (Convert.ToInt32(targetNode.Tag)==1 && comn.config.g_INTUSERROLE==(int)cls.operations.USERROLE.SUPERVISOR)
					{
						cls.operations objOP = new cls.operations();
					
						if(!objOP.allowOperation(comn.config.g_INTOPERATOR,(int)cls.operations.OPERATIONS.OP_ALL))
						{
							return;
						}
						objOP = null;
					}

					// Computers (image 3 or 4) cannot be drop targets, so a drop on one does
					// nothing.
					if(targetNode.ImageIndex != 3 && targetNode.ImageIndex != 4)
					{
						if(e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true))
						{
							// Retrieve the node being dragged
							TreeNode sourceNode = (TreeNode)e.Data.GetData("System.Windows.Forms.TreeNode");
						
							// Dropping a node onto its current parent does nothing. The move also
							// needs CheckChild to return false for the source and target pair.
							if (sourceNode.Parent !=targetNode)// if you are trying to move the node to the parent node , refuse to do it
							{

								if(!CheckChild(sourceNode,targetNode))
								{
									bool blnRet=false;
									// The last DragNode argument is true for a group (image 1) and
									// false for a computer. Any other image index leaves blnRet
									// false, so nothing moves.
									if(sourceNode.ImageIndex==1)
									{	
										blnRet = objNode.DragNode(sourceNode.Tag.ToString(), targetNode.Tag.ToString(), true);	//if drag node
									}
									else if(sourceNode.ImageIndex==3 || sourceNode.ImageIndex==4)
									{
										blnRet = objNode.DragNode(sourceNode.Tag.ToString(), targetNode.Tag.ToString(), false);	//if drag system
									}
									

									if(blnRet)
									{
										// The node is detached and reinserted at the index
										// getFirstSystemIndex returns for the target, rather than
										// appended to the end.
										sourceNode.Remove();
								
										targetNode.Nodes.Insert(objNode.getFirstSystemIndex(targetNode),sourceNode);
										i++;
										// Under Mono, removing the selected last node leaves no selection.
										if (tvwBC.SelectedNode == null)
											tvwBC.SelectedNode = sourceNode;
										selectedView(tvwBC.SelectedNode);
										tvwBC.Focus();
										
										if(sourceNode.ImageIndex==3 || sourceNode.ImageIndex==4)
										{
											// Only computer moves send a refresh message over the
											// console socket. The message is built from the new
											// group's tag, the computer's tag and the Normal
											// refresh type.
											comn.func.Send(comn.config.g_sktConsole,getRefreshData(targetNode.Tag.ToString(),sourceNode.Tag.ToString(),cls.dataProcess.g_BCrefreshType.Normal));
										}

										return;
									}
								}
							}
						}
						else if(e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))
						{
							// Each dragged list item is mapped back to its tree node by tag and
							// moved on its own. A failure or skip for one item does not stop the
							// rest.
							ListViewItem[] items = (ListViewItem[])e.Data.GetData("System.Windows.Forms.ListViewItem()");
							TreeNode sourceNode;

							foreach(ListViewItem listItem in items)
							{
								//get the system Node using the system Tag
								if(listItem.ImageIndex==3 || listItem.ImageIndex==4)
								{
									sourceNode = GetTreenodeComputer(tvwBC.Nodes[0], listItem.Tag.ToString());
								}
								else
								{
									sourceNode = GetTreenodeGroup(tvwBC.Nodes[0], listItem.Tag.ToString());
								}

								// Items whose tree node cannot be found, or that are already in
								// the target, are skipped.
								if (sourceNode !=null && sourceNode.Parent !=targetNode && !CheckChild(sourceNode,targetNode))
								{
									bool blnRet=false;
									if(listItem.ImageIndex==1)
									{	
										blnRet = objNode.DragNode(sourceNode.Tag.ToString(), targetNode.Tag.ToString(), true);	//if drag node
									}
									else if(listItem.ImageIndex==3 || listItem.ImageIndex==4)
									{
										blnRet = objNode.DragNode(sourceNode.Tag.ToString(), targetNode.Tag.ToString(), false);	//if drag system
									}
									

									// On success the item is removed from the list and its node
									// moved in the tree. The list view is then rebuilt for the
									// current selection after every item moved.
									if(blnRet)
									{
										//remove the source item from the list
										lvwBC.Items.Remove(listItem);
										
										//remove the node from the tree
										sourceNode.Remove();

										targetNode.Nodes.Insert(objNode.getFirstSystemIndex(targetNode),sourceNode);

										selectedView(tvwBC.SelectedNode);
										tvwBC.Focus();

										if(sourceNode.ImageIndex==3 || sourceNode.ImageIndex==4)
										{
											comn.func.Send(comn.config.g_sktConsole,getRefreshData(targetNode.Tag.ToString(),sourceNode.Tag.ToString(),cls.dataProcess.g_BCrefreshType.Normal));
										}
									}
								}
							}

						}
					}
				}
			}
			catch(Exception err)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				if(Marshal.GetHRForException(err) == -2147467262)
				{
					MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
					menuRefresh();
				}
				else
				{
					MessageBox.Show(err.Message,comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
				}
			}
		}

		/// <summary>
		/// Decides once, when the drag enters the tree, whether a move is allowed. The effect set
		/// here is what DragOver reads on each later event to decide whether to track the cursor.
		/// </summary>
		private void tvwBC_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			try
			{
				blnDrag=true;

				// Select the drag operation
				tvwBC.Select();

				// Roles other than administrator and -1 without the move permission get no drop
				// effect for the whole drag.
				if(comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR && comn.config.g_INTUSERROLE!=-1)
				{
					cls.operations objOP = new cls.operations();
					
					if(!objOP.allowOperation(comn.config.g_INTOPERATOR,(int)cls.operations.OPERATIONS.OP_MOVE))
					{
						e.Effect = DragDropEffects.None;
						return;
					}
					objOP = null;
				}


				if (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true))
				{
					// Records the selection before the drag starts, so DragLeave and DragDrop can
					// restore it after DragOver has changed it.
					m_SelNode = tvwBC.SelectedNode;

					// A supervisor may drag computers (image 3 or 4) within the tree, but not
					// groups.
					if(comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
					{
						//only do for system images
						if(m_SelNode.ImageIndex==3 || m_SelNode.ImageIndex==4)
						{

							e.Effect = DragDropEffects.Move;
							blnDrag=true;
						}
						else
						{
							//for not allowing the group name changing
							e.Effect = DragDropEffects.None;
							return;
						}
					}
					else
					{
						e.Effect = DragDropEffects.Move;
						blnDrag=true;
					}

				}
				else if (e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))
				{
					// List items are always given the Move effect here; the checks for each item
					// happen in DragDrop.
					e.Effect = DragDropEffects.Move;
					blnDrag=true;

					m_SelNode = tvwBC.SelectedNode;
				}
				else
				{
					e.Effect = DragDropEffects.None;
				}
			}
			catch(Exception err)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				if(Marshal.GetHRForException(err) == -2147467262)
				{
					MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
					menuRefresh();
				}
				else
				{
					MessageBox.Show(err.Message,comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
				}
			}
		}

		/// <summary>
		/// Undoes DragOver's highlighting when the cursor leaves the tree and switches AfterSelect
		/// back to normal list refreshing.
		/// </summary>
		private void tvwBC_DragLeave(object sender, System.EventArgs e)
		{
			tvwBC.SelectedNode = m_SelNode;
			blnDrag = false;
		}

		/// <summary>
		/// While dragging, selects the node under the cursor when it would be a valid target, and
		/// scrolls its neighbours into view.
		/// </summary>
		private void tvwBC_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{

			try
			{
				// A None effect left by DragEnter means the drag was refused, so no target is
				// tracked.
				if(e.Effect == DragDropEffects.None)
				{
					return;
				}

				if (!e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true) && !e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))
					return;

				TreeView tvwBC = (TreeView)sender ;
				
				// The mouse locations are relative to the screen, so they must be
				// converted to client coordinates
				Point targetPoint = tvwBC.PointToClient(new Point(e.X,e.Y));
				
				// Get The Tree Node and tree view Where the node is dropped
				TreeNode targetNode = tvwBC.GetNodeAt(targetPoint.X, targetPoint.Y);

				
				TreeNode sourceNode;

				if(targetNode != null)
				{
					if (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true))
					{
						// Retrieve the node being dragged
						sourceNode = (TreeNode)e.Data.GetData("System.Windows.Forms.TreeNode");

						// This node cannot be dropped on computers
						if(targetNode.ImageIndex != 3 && targetNode.ImageIndex != 4 && sourceNode.Parent !=targetNode && !CheckChild(sourceNode,targetNode))
						{
							// Selecting the target is only a highlight; with blnDrag set,
							// AfterSelect does not reload the list.
							tvwBC.SelectedNode = targetNode;
						}
					}
					else if(e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))
					{
						ListViewItem[] items = (ListViewItem[])e.Data.GetData("System.Windows.Forms.ListViewItem()");
						
						foreach(ListViewItem listItem in items)
						{
							//get the system Node using the system Tag
							if(listItem.ImageIndex==3 || listItem.ImageIndex==4)
							{
								sourceNode = GetTreenodeComputer(tvwBC.Nodes[0], listItem.Tag.ToString());
							}
							else
							{
								sourceNode = GetTreenodeGroup(tvwBC.Nodes[0], listItem.Tag.ToString());
							}

							// For list drags the target is highlighted as soon as any one dragged
							// item could be dropped on it.
							if (sourceNode != null && targetNode.ImageIndex != 3 && !(targetNode.ImageIndex == 4 | sourceNode.Parent ==targetNode | CheckChild(sourceNode,targetNode)))
							{
								tvwBC.SelectedNode = targetNode;
							}
						}
					}
				
                // nodMyNode holds the most recently hovered target; DragDrop clears it.
                if (targetNode != nodMyNode)
                {
                    nodMyNode = targetNode;
                }

				// Making the nodes just above and below the target visible scrolls the tree when
				// the cursor nears its top or bottom edge.
				if(targetNode.PrevVisibleNode != null)
				{
					targetNode.PrevVisibleNode.EnsureVisible();
				}

				if(targetNode.NextVisibleNode != null)
				{
					targetNode.NextVisibleNode.EnsureVisible();
				}
			}	
			}

			catch(Exception err)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				MessageBox.Show(err.Message,comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Starts a tree drag, carrying the TreeNode itself as the payload.
		/// </summary>
		private void tvwBC_ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
		{
			try
			{
				TreeNode  mnodDrag = (TreeNode) e.Item;
			
				if (mnodDrag == null)
				{
					return;
				}

				// The dragged node is selected first, because DragEnter stores SelectedNode into
				// m_SelNode.
				tvwBC.SelectedNode=mnodDrag;

				// Nodes with image index 0 are never dragged.
				if (mnodDrag.ImageIndex==0) 
				{
					return;
				}

				// Supervisors without the move permission cannot start a drag. Other roles are
				// checked later, in DragEnter.
				if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
				{
					cls.operations objOp = new cls.operations();
					if(!objOp.allowOperation(comn.config.g_INTOPERATOR,(int)cls.operations.OPERATIONS.OP_MOVE))
					{
						return;
					}
				}

				// DoDragDrop blocks until the drag ends, and the tree's drag events run during
				// this call.
				tvwBC.DoDragDrop(e.Item,DragDropEffects.Move);
			}
			catch(Exception err)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				if(Marshal.GetHRForException(err) == -2147467262)
				{
					MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
					menuRefresh();
				}
				else
				{
					MessageBox.Show(err.Message,comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
				}
			}
		}


		/// <summary>
		/// On a left click, prepares the drag cursor from the clicked node's icon and chooses the
		/// context menu. On a right click, selects the clicked node and chooses the menu by role.
		/// </summary>
		private void tvwBC_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				// Get the node underneath the mouse.
				TreeView tvwBC = (TreeView)sender ;
				TreeNode tNode = tvwBC.GetNodeAt(e.X,e.Y);

				if (e.Button == System.Windows.Forms.MouseButtons.Left)
				{
						if (tNode!=null)
						{
							// Converts the node's image into an icon handle, which becomes the
							// cursor GiveFeedback shows during a move.
							IntPtr iconHandle = ((Bitmap)tvwBC.ImageList.Images[tNode.ImageIndex]).GetHicon();
							Icon iconx = System.Drawing.Icon.FromHandle(iconHandle);
							int Valuewidth = iconx.Width;
							Valuewidth=Valuewidth+4;
							Rectangle BoundsX = tNode.Bounds;
							BoundsX.Offset(-Valuewidth, 0);
							BoundsX.Width = tNode.Bounds.Width + Valuewidth;
		
							// Nodes with image index 0 get no custom drag cursor and no File menu
							// update.
							if(tNode.ImageIndex != 0)
							{
								showMenuItems("mnuFile");
								if(Cur != null)
								{
									DestroyIcon(Cur.Handle);
								}
								Cur = new Cursor(iconx.Handle);
								iconx =null; 
							}
							else
							{
								DestroyIcon(iconHandle);
							}

							//for supervisors, dont allow any operation for the rootnode in the treeview
							if(tNode==tvwBC.Nodes[0] && comn.config.g_INTUSERROLE==(int)cls.operations.USERROLE.SUPERVISOR)
							{
								// A supervisor without the all-operations permission gets no
								// context menu and a disabled toolbar on the first root.
								cls.operations objOP = new cls.operations();
					
								if(!objOP.allowOperation(comn.config.g_INTOPERATOR,(int)cls.operations.OPERATIONS.OP_ALL))
								{
									tvwBC.ContextMenuStrip=null;
									//disable the toolbar buttons
									inactiveMenuToolbar();
									return;
								}
								objOP = null;
							}
							else
							{
								// This runs for every node except the top node, which skips it
								// even when a non-supervisor clicks it.
								tvwBC.ContextMenuStrip=cmnuContext;
							}
						
						}

				}
					//Right Mouse Click
				else if (e.Button == System.Windows.Forms.MouseButtons.Right)
				{
					if(tNode != null)
					{
						//conetxt menu is only assigned to treeNodes
						tvwBC.SelectedNode=null;
						// Clearing the selection first makes AfterSelect run again even when the
						// same node is clicked twice.
						tvwBC.SelectedNode=tNode;
						

						//for supervisors, dont allow any operation for the rootnode in the treeview
						if(tNode==tvwBC.Nodes[0])
						{
							if(comn.config.g_INTUSERROLE==(int)cls.operations.USERROLE.SUPERVISOR)
							{
								cls.operations objOP = new cls.operations();
					
								if(!objOP.allowOperation(comn.config.g_INTOPERATOR,(int)cls.operations.OPERATIONS.OP_ALL))
								{
									//set the context menu to null
									tvwBC.ContextMenuStrip=null;
									//disable the toolbar buttons
									inactiveMenuToolbar();
									return;
								}
								else
								{
									tvwBC.ContextMenuStrip = cmnuContext;
								}
								objOP = null;
							}
							else
							{
								tvwBC.ContextMenuStrip = cmnuContext;
							}
						}
						else
						{
							// show the trew context menu
							tvwBC.ContextMenuStrip=cmnuContext;
						}
					}
					else
					{
						// Right-clicking empty space in the tree uses the tree-level menu instead
						// of the node menu.
						tvwBC.ContextMenuStrip = cmnuTree;
					}
				}
			}
			catch(Exception err)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				MessageBox.Show(err.Message,comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
			}
		}
		/// <summary>
		/// During a move, shows the icon cursor built in MouseDown. Any other effect uses the
		/// standard cursors.
		/// </summary>
		private void tvwBC_GiveFeedback(object sender, System.Windows.Forms.GiveFeedbackEventArgs e)
		{
			try
			{
				if(e.Effect == DragDropEffects.Move)
				{
					// Set the custom cursor based upon the effect.
					e.UseDefaultCursors = false;
					// Cur comes from the last left-click in MouseDown.
					Cursor.Current = Cur;
				}
				else
				{
					e.UseDefaultCursors = true;
				}
			}
			catch(Exception err)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				MessageBox.Show(err.Message,comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
			}

		}
		#endregion

		#region lvwBC_EVENTS

		/// <summary>
		/// Checks a finished list label edit in the same order as the tree handler. The rename is
		/// then copied to the tree node whose tag matches the edited item.
		/// </summary>
		private void lvwBC_AfterLabelEdit(object sender, System.Windows.Forms.LabelEditEventArgs e)
		{
			try
			{
				if (e.Label!= null)
				{
					// check for empty name
					if (e.Label.Trim().Length == 0)
					{
						MessageBox.Show("Please enter a valid group/computer name...!",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
						e.CancelEdit=true;
						return;
					}

					// check for invalid characters
					if(e.Label.IndexOfAny(comn.config.g_anyOfGroup)!=-1)
					{
						MessageBox.Show("Group/computer name contains characters which are not allowed...! Characters which are not allowed include `~!@%^&*\\|;:'<.>/?,\"",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
						e.CancelEdit=true;
						return;
					}

					// check for exceeding the characters
					if(!objNode.checkLabelLength(e.Label.Trim()))
					{
						MessageBox.Show("The Group/computer name should be less than 30 characters...!",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
						e.CancelEdit=true;
						return;
					}

					// The type and tag come from the edited item at index e.Item, which is
					// also the item whose text is written.
					if (lvwBC.Items[e.Item].ImageIndex!=3 && lvwBC.Items[e.Item].ImageIndex!=4)
					{
						// database entry edit
						if(!objNode.editGroupName(e.Label.Trim(),lvwBC.Items[e.Item].Tag.ToString()))
						{
							MessageBox.Show("The specified group name already exists...! Please enter a different group name.",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Warning);
							e.CancelEdit=true;
						}
						else
						{
							e.CancelEdit=true;
							// As in the tree handler, the edit is cancelled and the trimmed text
							// set by hand, so stored and shown names match.
							lvwBC.Items[e.Item].Text=e.Label.Trim();

							TreeGroupEdit(tvwBC.Nodes[0],e.Label.Trim(),lvwBC.Items[e.Item].Tag.ToString());
						}
					}
					else
					{
						// database entry edit
						if(!objNode.editSystemName(e.Label.Trim(),lvwBC.Items[e.Item].Tag.ToString()))
						{
							// A failed computer rename is cancelled without a message.
							e.CancelEdit=true;
						}
						else
						{
							e.CancelEdit=true;
							lvwBC.Items[e.Item].Text=e.Label.Trim();

							TreeSystemEdit(tvwBC.Nodes[0],e.Label.Trim(),lvwBC.Items[e.Item].Tag.ToString());
						}
					}
				}

			}
			catch(Exception err)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(err).ToString() + ": " + err.Message+"\r\n"+err.StackTrace,comn.clsLogToFile.LOGTYPE.bcLogError,true);
				if(Marshal.GetHRForException(err) == -2147467262)
				{
					MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.",comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
					menuRefresh();
				}
				else
				{
					MessageBox.Show(err.Message,comn.config.g_cSTRMSGTITLE,MessageBoxButtons.OK,MessageBoxIcon.Error);
				}
			}
		}

		#endregion
	}
}
