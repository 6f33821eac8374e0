/*
 * Sets the visibility, enabled state, check marks and captions of the form's File, Tools, context
 * and advanced menu items for whatever teacher, group or computer is currently selected. The
 * single method first works out a TeacherId or GroupId from the focused list view item or the
 * selected tree node, using the item's image index to tell the kinds apart. It then takes one of
 * three branches: teacher, group or nothing selected. The teacher and group branches read lock
 * bits, the internet schedule, the application blocker state and the internet setting mapping from
 * helper objects, and use them to set captions and check marks. When the operator's role is 1, a
 * final pass turns off every item whose operation number the operator lacks, so that pass has to
 * run after the branches have enabled things.
 */
using System;
using System.Windows.Forms;
using System.Xml.XPath;
using System.Diagnostics;
using System.Management;
using System.Runtime.InteropServices;
using BrowseControl.comn;
using BrowseControl.cls;

namespace BrowseControl
{
	public partial class frmBrowseControl : System.Windows.Forms.Form
	{


        /// <summary>
        /// Rebuilds one menu's state, chosen by strMenu: "mnuFile", "mnuTools", "cmnuContext" or
        /// "mnuAdv". Any other string matches no branch, so the call changes nothing. Each call
        /// only writes the properties it reaches, and items it does not touch keep whatever state
        /// an earlier call left. The form's state therefore depends on the order in which the menus
        /// were shown, not only on the current selection. Any exception is logged and thrown again
        /// to the caller.
        /// </summary>
        private void showMenuItems(string strMenu)
        {
            
            // TeacherId and GroupId start at zero, and zero means "not selected". At most one of
            // them ends up non-zero, and that choice decides which branch runs. When both stay
            // zero, the "nothing selected" branch runs.
            int TeacherId = 0;
            int GroupId = 0;
            // Bitmask returned by m_objBlock.getLock. Each lock kind is tested with a bitwise AND
            // against its own mask field.
            int LOCK;
            // Internet schedule code from getSchedule. The values 0, 1 and 2 have their own cases,
            // and every other value falls into the timer case.
            int GroupSCH;
            // Result of the internet setting lookup. A value of 1 disables Apply for a teacher and
            // enables Inherit for a group. Any other value does the opposite.
            int mapGrp = 0;
            // Application blocker state. Only 0 and 1 change the AppSCH check mark.
            int iRet;
            // True only when the selected item's image index is 3. The group branches use it to
            // choose between the power and lock items on one side and the single Boot item on the
            // other.
            bool userComputer = false;

            // Created only when the operator role is 1. Every call on it sits behind the same role
            // test, so with other roles it stays null and is never dereferenced.
            operations objOp = null;
            // Holds the role-1 operator's allowed operations as returned by getUserOperations.
            // allowedOperation takes it by ref and is asked about one operation number at a time.
            string UserOperations = "";
            // Tracks whether an advanced-menu item above the current one is already visible. A
            // separator is shown only when something sits above it.
            bool mnuExists = false;


            // Any failure below, including a Tag that Convert.ToInt32 cannot parse, is logged and
            // thrown again. The finally block then releases objOp.
            try
            {
                // For role 1, fetches the operator's operation list once per call. Every branch's
                // permission checks reuse this list.
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    objOp = new operations();
                    UserOperations = objOp.getUserOperations(comn.config.g_INTOPERATOR);
                }

                // File menu: Add New, Rename, Delete, Refresh and Properties.
                if (strMenu == "mnuFile")
                {

                    // The selection is taken from whichever of the two controls has focus. If
                    // focus is on any other control, both ids stay zero and every File item is
                    // disabled.
                    if (this.ActiveControl.Name == "lvwBC")
                    {
                        // With no focused item, the ids stay zero. Items whose image index is not
                        // 1, 3 or 4 also leave them at zero.
                        if (lvwBC.FocusedItem != null)
                        {

                            ///Focused list view item is a Teacher or an Assigned Computer
                            if (lvwBC.FocusedItem.ImageIndex == 1)
                            {
                                // Convert.ToInt32 of a null Tag gives 0, so such an item is
                                // treated as nothing selected. A non-numeric string Tag throws a
                                // FormatException, which reaches the catch block.
                                TeacherId = System.Convert.ToInt32(lvwBC.FocusedItem.Tag);
                                GroupId = 0;
                            }
                            //Focused list view item is a Group or an User Group
                            else if (lvwBC.FocusedItem.ImageIndex == 3 || lvwBC.FocusedItem.ImageIndex == 4)
                            {
                                TeacherId = 0;
                                // Image indexes 3 and 4 both yield a GroupId. Only 3 sets
                                // userComputer, and that later decides whether Delete is allowed.
                                GroupId = System.Convert.ToInt32(lvwBC.FocusedItem.Tag);
                                if (lvwBC.FocusedItem.ImageIndex == 3)
                                {
                                    ///Focused list view item is a Group
                                    userComputer = true;
                                }
                            }
                        }
                    }
                    else if (this.ActiveControl.Name == "tvwBC")
                    {
                        // A tree view with no selected node leaves both ids at zero, which
                        // disables the whole File menu.
                        if (tvwBC.SelectedNode != null)
                        {
                                                       

                            ///Selected tree view node is a Teacher or Assigned System
                            if (tvwBC.SelectedNode.ImageIndex == 1 || tvwBC.SelectedNode.ImageIndex == 0)
                            {
                                // In the tree, image index 0 also counts as a teacher, unlike the
                                // list view, where only index 1 does.
                                TeacherId = System.Convert.ToInt32(tvwBC.SelectedNode.Tag);
                                GroupId = 0;

                                // Delete is decided here during selection, because the teacher
                                // branch below never touches mnuFileDelete. Whatever is set here
                                // is the final value for a teacher.
                                if (tvwBC.SelectedNode.ImageIndex == 0)
                                {
                                    mnuFileDelete.Enabled = false;
                                    // A role-1 operator without operation 6 has both ids reset to
                                    // zero for an index-0 node. The call then falls into the
                                    // branch that disables every File item.
                                    if (tvwBC.SelectedNode.ImageIndex == 0 && comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                                    {
                                        // allowOperation takes the operator id directly. It is a
                                        // different call from allowedOperation, which checks the
                                        // cached UserOperations list.
                                        if (!objOp.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.OPERATIONS.OP_ALL))
                                        {
                                            TeacherId = 0;
                                            GroupId = 0;
                                        }
                                    }
                                }
                                else
                                {
                                    if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                                    {
                                        // For an index-1 teacher node, Delete follows operation 0
                                        // for role 1 and is always enabled for other roles. An
                                        // index-0 node never gets Delete.
                                        mnuFileDelete.Enabled = objOp.allowedOperation(ref UserOperations, 0);
                                    }
                                    else
                                    {
                                        mnuFileDelete.Enabled = true;
                                    }
                                }
                                

                            }
                            ///Selected tree view node is a Group or User Group
                            else if (tvwBC.SelectedNode.ImageIndex == 3 || tvwBC.SelectedNode.ImageIndex == 4)
                            {
                                TeacherId = 0;
                                GroupId = System.Convert.ToInt32(tvwBC.SelectedNode.Tag);

                                if (tvwBC.SelectedNode.ImageIndex == 3)
                                {
                                    userComputer = true;
                                }
                            }

                        }
                    }

                    // Teacher selected: Refresh and Properties are always on, and Add New and
                    // Rename depend on operation 0 for role 1.
                    if (TeacherId != 0)
                    {


                        // Both items are tied to operation 0, the same number that controls Delete
                        // for an index-1 node above.
                        if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                        {

                            mnuFileAddNew.Enabled = objOp.allowedOperation(ref UserOperations, 0);
                            mnuFileRename.Enabled = objOp.allowedOperation(ref UserOperations, 0);
                        }
                        else
                        {
                            mnuFileAddNew.Enabled = true;
                            mnuFileRename.Enabled = true;
                        }
                        mnuFileRefresh.Enabled = true;
                        mnuFileProperties.Enabled = true;
                                               
                    }
                    else if (GroupId != 0)
                    {
                        // Image index 4 (userComputer false) allows Delete, and index 3 does not.
                        // Unlike the teacher path, no permission check applies to Delete here.
                        if (!userComputer)
                        {
                            mnuFileDelete.Enabled = true;
                        }
                        else
                        {
                            mnuFileDelete.Enabled = false;
                        }
                        
                        // Groups cannot be added to from the File menu in any mode or role.
                        mnuFileAddNew.Enabled = false;

                        // When g_INTBCMODE is 1, group rename is off for everyone. Otherwise it
                        // follows operation 0 for role 1 and is on for other roles.
                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            mnuFileRename.Enabled = false;
                        }
                        else
                        {
                            if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                            {
                                mnuFileRename.Enabled = objOp.allowedOperation(ref UserOperations, 0);
                            }
                            else
                            {
                                mnuFileRename.Enabled = true;
                            }
                        }

                                     
                        mnuFileRefresh.Enabled = true;
                        mnuFileProperties.Enabled = true;
                    }
                    else
                    {
                        // Nothing usable is selected, which includes a role-1 operator denied
                        // operation 6 on an index-0 node. Every File item is disabled.
                        mnuFileAddNew.Enabled = false;
                        mnuFileRename.Enabled = false;
                        mnuFileDelete.Enabled = false;
                        mnuFileRefresh.Enabled = false;
                        mnuFileProperties.Enabled = false;
                     }
                }
                else if (strMenu == "mnuTools")
                {

                    // Tools menu. The selection is resolved the same way as for the File menu,
                    // except that Delete is not handled here.
                    if (this.ActiveControl.Name == "lvwBC")
                    {
                        if (lvwBC.FocusedItem != null)
                        {

                            ///Focused list view item is a Teacher or an Assigned Computer
                            if (lvwBC.FocusedItem.ImageIndex == 1)
                            {
                                TeacherId = System.Convert.ToInt32(lvwBC.FocusedItem.Tag);
                                GroupId = 0;
                            }
                            //Focused list view item is a Group or an User Group
                            else if (lvwBC.FocusedItem.ImageIndex == 3 || lvwBC.FocusedItem.ImageIndex == 4)
                            {
                                TeacherId = 0;
                                GroupId = System.Convert.ToInt32(lvwBC.FocusedItem.Tag);
                                if (lvwBC.FocusedItem.ImageIndex == 3)
                                {
                                    ///Focused list view item is a Group
                                    userComputer = true;
                                }
                            }

                        }
                    }
                    else if (this.ActiveControl.Name == "tvwBC")
                    {
                        if (tvwBC.SelectedNode != null)
                        {

                            ///Selected tree view node is a Teacher or Assigned System
                            if (tvwBC.SelectedNode.ImageIndex == 1 || tvwBC.SelectedNode.ImageIndex == 0)
                            {
                                TeacherId = System.Convert.ToInt32(tvwBC.SelectedNode.Tag);
                                GroupId = 0;

                                // The same operation-6 check as in the File menu. A denied index-0
                                // node leaves both ids at zero, so the "nothing selected" branch
                                // hides the teacher-only tools.
                                if (tvwBC.SelectedNode.ImageIndex == 0 && comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                                {
                                    if (!objOp.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.OPERATIONS.OP_ALL))
                                    {
                                        TeacherId = 0;
                                        GroupId = 0;
                                    }
                                }

                            }
                            ///Selected tree view node is a Group or User Group
                            else if (tvwBC.SelectedNode.ImageIndex == 3 || tvwBC.SelectedNode.ImageIndex == 4)
                            {
                                TeacherId = 0;
                                GroupId = System.Convert.ToInt32(tvwBC.SelectedNode.Tag);

                                if (tvwBC.SelectedNode.ImageIndex == 3)
                                {
                                    userComputer = true;
                                }
                            }

                        }
                    }

                    // Teacher selected: every tool is shown and enabled. The lock captions,
                    // internet check marks and application blocker check then reflect the
                    // teacher's stored state, and the permission pass at the end may still disable
                    // items.
                    if (TeacherId != 0)
                    {

                        mnuToolsName.Visible = true;
                        toolStripSeparator6.Visible = true;

                        // The four internet items follow operation 3 for role 1. The permission
                        // pass at the end tests operation 3 again and also covers the schedule,
                        // Apply, Inherit and Clear items.
                        if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                        {
                            mnuToolsInternet.Enabled = objOp.allowedOperation(ref UserOperations, 3);
                            mnuToolsInternetON.Enabled = objOp.allowedOperation(ref UserOperations, 3);
                            mnuToolsInternetOFF.Enabled = objOp.allowedOperation(ref UserOperations, 3);
                            mnuToolsTimer.Enabled = objOp.allowedOperation(ref UserOperations, 3);
                        }
                        else
                        {
                            mnuToolsInternet.Enabled = true;
                            mnuToolsInternetON.Enabled = true;
                            mnuToolsInternetOFF.Enabled = true;
                            mnuToolsTimer.Enabled = true;
                        }

                        mnuToolsServices.Visible = true;
                        toolStripSeparator5.Visible = true;
                        mnuToolsShutdown.Visible = true;
                        mnuToolsShutdown.Enabled = true;
                        mnuToolsRestart.Visible = true;
                        mnuToolsRestart.Enabled = true;
                        mnuToolsBoot.Visible = true;
                        mnuToolsBoot.Enabled = true;
                        // The GSI item and its separator are only for group selections with image
                        // index 3, so they stay hidden for teachers.
                        toolStripSeparator12.Visible = false;
                        mnuToolsGSI.Visible = false;
                        toolStripSeparator13.Visible = true;
                        mnuToolsBlockFloppy.Visible = true;
                        mnuToolsBlockCD.Visible = true;
                        mnuToolsBlockUSB.Visible = true;
                        mnuToolsLock.Visible = true;

                        mnuToolsLock.Enabled = true;
                        mnuToolsBlockFloppy.Enabled = true;
                        mnuToolsBlockCD.Enabled = true;
                        mnuToolsBlockUSB.Enabled = true;

                        mnuToolsURLfilter.Enabled = true;
                        mnuToolsURLfilter.Visible = true;
                        toolStripSeparator8.Visible = true;
                        mnuToolsApp.Enabled = true;
                        mnuToolsApp.Visible = true;
                        mnuToolsAppSCH.Enabled = true;
                        mnuToolsAppSCH.Visible = true;
                        toolStripSeparator9.Visible = true;
                        mnuToolsGroupSettings.Visible = true;
                        mnuToolsGroupSettings.Enabled = true;
                        mnuToolsCopy.Visible = true;
                        mnuToolsCopy.Enabled = true;
                        mnuToolsClientSettings.Enabled = true;
                        mnuToolsClientSettings.Visible = true;
                        toolStripSeparator11.Visible = true;
                        mnuToolsShtSch.Visible = true;
                        mnuToolsShtSch.Enabled = true;
                        toolStripSeparator48.Visible = true;




                        // Queried with GroupId 0 because only a teacher is selected. Each caption
                        // shows the action that would reverse the current state. For example, if
                        // LOCK has the computer and USB bits set but not the floppy or CD bits,
                        // the items read "Unlock Computer", "Block Floppy Drive", "Block CD Drive"
                        // and "Unblock USB Drive".
                        LOCK = m_objBlock.getLock(TeacherId, GroupId);

                        // Convert.ToBoolean of an int is true for any non-zero value, so this
                        // tests whether the masked bit is set.
                        if (System.Convert.ToBoolean(LOCK & m_INTCOMPUTERLOCK))
                        {
                            mnuToolsLock.Text = "Unlock Computer";
                        }
                        else
                        {
                            mnuToolsLock.Text = "Lock Computer";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_INTFLOPPYLOCK))
                        {
                            mnuToolsBlockFloppy.Text = "Unblock Floppy Drive";
                        }
                        else
                        {
                            mnuToolsBlockFloppy.Text = "Block Floppy Drive";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_cINTCDLOCK))
                        {
                            mnuToolsBlockCD.Text = "Unblock CD Drive";
                        }
                        else
                        {
                            mnuToolsBlockCD.Text = "Block CD Drive";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_cINTUSBLOCK))
                        {
                            mnuToolsBlockUSB.Text = "Unblock USB Drive";
                        }
                        else
                        {
                            mnuToolsBlockUSB.Text = "Block USB Drive";
                        }


                        // Exactly one of ON, OFF, the schedule item and Timer is checked for each
                        // outcome. For a teacher, the schedule item stays enabled in every case.
                        GroupSCH = getSchedule(TeacherId, GroupId);



                        // Schedule 0 checks OFF and leaves Clear enabled.
                        if (GroupSCH == 0)
                        {
                            mnuToolsInternetON.Checked = false;
                            mnuToolsInternetOFF.Checked = true;
                            mnuToolsInternetSch.Checked = false;
                            mnuToolsInternetSch.Enabled = true;
                            mnuToolsTimer.Checked = false;
                            mnuToolsClear.Enabled = true;
                        }
                        else if (GroupSCH == 1)
                        {
                            // Schedule 1 checks ON. It is the only case that disables Clear.
                            mnuToolsInternetON.Checked = true;
                            mnuToolsInternetOFF.Checked = false;
                            mnuToolsInternetSch.Checked = false;
                            mnuToolsInternetSch.Enabled = true;
                            mnuToolsTimer.Checked = false;
                            mnuToolsClear.Enabled = false;
                        }
                        else if (GroupSCH == 2)
                        {
                            // Schedule 2 checks the schedule item.
                            mnuToolsInternetON.Checked = false;
                            mnuToolsInternetOFF.Checked = false;
                            mnuToolsInternetSch.Checked = true;
                            mnuToolsInternetSch.Enabled = true;
                            mnuToolsTimer.Checked = false;
                            mnuToolsClear.Enabled = true;
                        }
                        else
                        {
                            // Any other code, for example 3 or -1, checks Timer.
                            mnuToolsInternetON.Checked = false;
                            mnuToolsInternetOFF.Checked = false;
                            mnuToolsInternetSch.Checked = false;
                            mnuToolsInternetSch.Enabled = true;
                            mnuToolsTimer.Checked = true;
                            mnuToolsClear.Enabled = true;
                        }

                        // State 0 unchecks AppSCH and state 1 may check it. Any other value leaves
                        // the check mark as the previous call left it.
                        iRet = getAppBlockerState(TeacherId);



                        switch (iRet)
                        {
                            case 0:
                                mnuToolsAppSCH.Checked = false;
                                break;
                            case 1:
                                // The check mark is set only when this condition holds. Otherwise
                                // it keeps its earlier value.
                                if (mnuToolsAppSCH.Enabled == true)
                                {
                                    mnuToolsAppSCH.Checked = true;
                                }
                                break;
                        }


                        // With g_INTBCMODE 1 the lookup goes through internetSettingUser, and
                        // otherwise through internetSetting. Both take the same ids, and both
                        // results are read the same way.
                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            mapGrp = objSHset.internetSettingUser(TeacherId, GroupId);
                        }
                        else
                        {
                            mapGrp = objSHset.internetSetting(TeacherId, GroupId);
                        }

                        // Always true here, because this branch is only entered with a non-zero
                        // TeacherId.
                        if (TeacherId != 0)
                        {
                            mnuToolsInherit.Visible = false;
                            mnuToolsApply.Visible = true;
                            // For a teacher, Apply is shown instead of Inherit. It is disabled
                            // when mapGrp is 1 and enabled otherwise.
                            if (mapGrp == 1)
                            {
                                mnuToolsApply.Enabled = false;
                            }
                            else
                            {
                                mnuToolsApply.Enabled = true;
                            }
                        }



                    }
                    else if (GroupId != 0)
                    {

                        // Group selected: internet and power items are enabled without a
                        // permission check at this point. The teacher-only items (URL filter,
                        // apps, settings, copy, shutdown schedule) are hidden.
                        mnuToolsName.Visible = true;
                        toolStripSeparator6.Visible = true;


                        // These are enabled for every role here. For role 1 the final permission
                        // pass disables them again when operation 3 is missing.
                        mnuToolsInternet.Enabled = true;
                        mnuToolsInternetON.Enabled = true;
                        mnuToolsInternetOFF.Enabled = true;
                        mnuToolsTimer.Enabled = true;

                        mnuToolsServices.Visible = true;
                        mnuToolsShutdown.Visible = true;
                        mnuToolsShutdown.Enabled = true;
                        mnuToolsRestart.Visible = true;
                        mnuToolsRestart.Enabled = true;
                        mnuToolsBoot.Visible = true;
                        mnuToolsBoot.Enabled = true;
                        toolStripSeparator12.Visible = false;
                        mnuToolsGSI.Visible = false;

                        mnuToolsBlockFloppy.Visible = true;
                        mnuToolsBlockCD.Visible = true;
                        mnuToolsLock.Visible = true;


                        // Hiding these also hides their separators, so no separator is left
                        // stranded for a group.
                        mnuToolsURLfilter.Enabled = false;
                        mnuToolsURLfilter.Visible = false;
                        toolStripSeparator8.Visible = false;
                        mnuToolsApp.Enabled = false;
                        mnuToolsApp.Visible = false;
                        mnuToolsAppSCH.Enabled = false;
                        mnuToolsAppSCH.Visible = false;
                        toolStripSeparator9.Visible = false;
                        mnuToolsGroupSettings.Visible = false;
                        mnuToolsCopy.Enabled = false;
                        mnuToolsCopy.Visible = false;
                        mnuToolsClientSettings.Visible = false;
                        mnuToolsClientSettings.Enabled = false;
                        toolStripSeparator11.Visible = false;
                        mnuToolsShtSch.Visible = false;
                        toolStripSeparator48.Visible = false;




                        // Queried with TeacherId 0, so the lock bits are the group's. The captions
                        // follow the same rule as for a teacher: a set bit shows the "Unlock" or
                        // "Unblock" wording.
                        LOCK = m_objBlock.getLock(TeacherId, GroupId);

                        if (System.Convert.ToBoolean(LOCK & m_INTCOMPUTERLOCK))
                        {
                            mnuToolsLock.Text = "Unlock Computer";
                        }
                        else
                        {
                            mnuToolsLock.Text = "Lock Computer";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_INTFLOPPYLOCK))
                        {
                            mnuToolsBlockFloppy.Text = "Unblock Floppy Drive";
                        }
                        else
                        {
                            mnuToolsBlockFloppy.Text = "Block Floppy Drive";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_cINTCDLOCK))
                        {
                            mnuToolsBlockCD.Text = "Unblock CD Drive";
                        }
                        else
                        {
                            mnuToolsBlockCD.Text = "Block CD Drive";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_cINTUSBLOCK))
                        {
                            mnuToolsBlockUSB.Text = "Unblock USB Drive";
                        }
                        else
                        {
                            mnuToolsBlockUSB.Text = "Block USB Drive";
                        }


                        // Same check-mark mapping as for a teacher, except that the schedule item
                        // is disabled in every case.
                        GroupSCH = getSchedule(TeacherId, GroupId);

                        if (GroupSCH == 0)
                        {
                            mnuToolsInternetON.Checked = false;
                            mnuToolsInternetOFF.Checked = true;
                            mnuToolsInternetSch.Checked = false;
                            mnuToolsInternetSch.Enabled = false;
                            mnuToolsTimer.Checked = false;
                            mnuToolsClear.Enabled = true;
                        }
                        else if (GroupSCH == 1)
                        {
                            mnuToolsInternetON.Checked = true;
                            mnuToolsInternetOFF.Checked = false;
                            mnuToolsInternetSch.Checked = false;
                            mnuToolsInternetSch.Enabled = false;
                            mnuToolsTimer.Checked = false;
                            mnuToolsClear.Enabled = false;
                        }
                        else if (GroupSCH == 2)
                        {
                            mnuToolsInternetON.Checked = false;
                            mnuToolsInternetOFF.Checked = false;
                            mnuToolsInternetSch.Checked = true;
                            mnuToolsInternetSch.Enabled = false;
                            mnuToolsTimer.Checked = false;
                            mnuToolsClear.Enabled = true;
                        }
                        else
                        {
                            mnuToolsInternetON.Checked = false;
                            mnuToolsInternetOFF.Checked = false;
                            mnuToolsInternetSch.Checked = false;
                            mnuToolsInternetSch.Enabled = false;
                            mnuToolsTimer.Checked = true;
                            mnuToolsClear.Enabled = true;
                        }






                        // Whatever case ran above, the schedule item ends disabled for a group.
                        mnuToolsInternetSch.Enabled = false;
                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            mapGrp = objSHset.internetSettingUser(TeacherId, GroupId);
                        }
                        else
                        {
                            mapGrp = objSHset.internetSetting(TeacherId, GroupId);
                        }
                        // For a group, Inherit replaces Apply. It is enabled only when mapGrp is
                        // 1, the reverse of the teacher's Apply rule.
                        mnuToolsInherit.Visible = true;
                        mnuToolsApply.Visible = false;
                        if (mapGrp == 1)
                        {
                            mnuToolsInherit.Enabled = true;
                        }
                        else
                        {
                            mnuToolsInherit.Enabled = false;
                        }
                        // Image index 4 (userComputer false) keeps only Boot among the power items
                        // and hides the services, GSI and all lock items with their separators.
                        if (!userComputer)
                        {
                            mnuToolsServices.Visible = false;
                            toolStripSeparator5.Visible = false;
                            mnuToolsShutdown.Visible = false;
                            mnuToolsRestart.Visible = false;
                            mnuToolsBoot.Visible = true;
                            toolStripSeparator12.Visible = false;
                            toolStripSeparator13.Visible = false;
                            mnuToolsGSI.Visible = false;
                            mnuToolsBlockFloppy.Visible = false;
                            mnuToolsBlockCD.Visible = false;
                            mnuToolsBlockUSB.Visible = false;
                            mnuToolsLock.Visible = false;
                        }
                        else
                        {
                            // Image index 3 swaps this around: Boot is hidden, Services, Shutdown,
                            // Restart and GSI are shown, and the lock items are shown and enabled.
                            mnuToolsServices.Visible = true;
                            toolStripSeparator5.Visible = true;
                            mnuToolsBoot.Visible = false;
                            mnuToolsShutdown.Visible = true;
                            mnuToolsRestart.Visible = true;
                            toolStripSeparator12.Visible = true;

                            // When g_INTBCMODE is 1, GSI is always visible but enabled only when
                            // getUserLoginCount returns exactly 1. For example, a count of 0 or 2
                            // shows it greyed out. In the other mode it is always enabled.
                            if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                            {
                                if (objNode.getUserLoginCount(GroupId) == 1)
                                {
                                    mnuToolsGSI.Enabled = true;
                                    mnuToolsGSI.Visible = true;
                                }
                                else
                                {
                                    mnuToolsGSI.Enabled = false;
                                    mnuToolsGSI.Visible = true;
                                }
                            }
                            else
                            {
                                mnuToolsGSI.Enabled = true;
                                mnuToolsGSI.Visible = true;
                            }
                            


                            toolStripSeparator13.Visible = true;
                            mnuToolsBlockFloppy.Visible = true;
                            mnuToolsBlockCD.Visible = true;
                            mnuToolsBlockUSB.Visible = true;
                            mnuToolsLock.Visible = true;
                                                        
                            mnuToolsLock.Enabled = true;
                            mnuToolsBlockFloppy.Enabled = true;
                            mnuToolsBlockCD.Enabled = true;
                            mnuToolsBlockUSB.Enabled = true;
                           


                        }

                        mnuFileRename.Enabled = true;

                    }
                    else
                    {
                        // Nothing selected: the teacher-only items are hidden and every internet
                        // item is disabled. Services, Shutdown, Restart, Boot, GSI and the lock
                        // items are not touched here, so they keep their state from the previous
                        // call.
                        mnuToolsName.Visible = false;
                        toolStripSeparator6.Visible = false;

                        mnuToolsURLfilter.Enabled = false;
                        mnuToolsURLfilter.Visible = false;
                        toolStripSeparator8.Visible = false;
                        mnuToolsApp.Enabled = false;
                        mnuToolsApp.Visible = false;
                        mnuToolsAppSCH.Enabled = false;
                        mnuToolsAppSCH.Visible = false;
                        toolStripSeparator9.Visible = false;
                        mnuToolsGroupSettings.Visible = false;
                        mnuToolsCopy.Visible = false;
                        mnuToolsCopy.Enabled = false;
                        mnuToolsClientSettings.Visible = false;
                        mnuToolsClientSettings.Enabled = false;
                        toolStripSeparator11.Visible = false;

                        mnuToolsInternet.Enabled = false;
                        mnuToolsInternetON.Enabled = false;
                        mnuToolsInternetOFF.Enabled = false;
                        mnuToolsInternetSch.Enabled = false;
                        mnuToolsTimer.Enabled = false;
                        mnuToolsApply.Enabled = false;
                        mnuToolsInherit.Enabled = false;
                        mnuToolsClear.Enabled = false;


                    }



                    // Permission pass for role 1. It runs after the branch so that it can override
                    // what the branch enabled, and apart from Services it only ever disables. For
                    // example, an operator without operation 4 loses Shutdown, Restart and Boot
                    // even though the teacher branch had just enabled them.
                    if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                    {
                        // Services is the one item set both ways by the pass: it is enabled
                        // exactly when operation 1 is allowed, whatever the branch did.
                        mnuToolsServices.Enabled = objOp.allowedOperation(ref UserOperations, 1);

                        ///check is internet control enabled
                        if (!objOp.allowedOperation(ref UserOperations, 3))
                        {
                            mnuToolsInternet.Enabled = false;
                            mnuToolsInternetON.Enabled = false;
                            mnuToolsInternetOFF.Enabled = false;
                            mnuToolsInternetSch.Enabled = false;
                            mnuToolsTimer.Enabled = false;
                            mnuToolsApply.Enabled = false;
                            mnuToolsInherit.Enabled = false;
                            mnuToolsClear.Enabled = false;
                        }


                        // Operation 4 controls the three power items together.
                        if (!objOp.allowedOperation(ref UserOperations, 4))
                        {
                            mnuToolsShutdown.Enabled = false;
                            mnuToolsRestart.Enabled = false;
                            mnuToolsBoot.Enabled = false;
                        }


                        // Operation 31 controls the shutdown schedule item.
                        if (!objOp.allowedOperation(ref UserOperations, 31))
                        {
                            mnuToolsShtSch.Enabled = false;
                        }


                        // Operation 5 controls computer lock and all three drive blocks together,
                        // whatever their current caption.
                        if (!objOp.allowedOperation(ref UserOperations, 5))
                        {
                            mnuToolsLock.Enabled = false;
                            mnuToolsBlockFloppy.Enabled = false;
                            mnuToolsBlockCD.Enabled = false;
                            mnuToolsBlockUSB.Enabled = false;
                        }


                        // Each remaining check maps one operation number to one item: 10 to URL
                        // filter, 16 to App, 22 to AppSCH, 23 to Group Settings, 24 to Client
                        // Settings and 25 to Copy. These items are hidden for groups and for an
                        // empty selection, so the checks only change what a teacher selection
                        // shows.
                        if (!objOp.allowedOperation(ref UserOperations, 10))
                        {
                            mnuToolsURLfilter.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 16))
                        {
                            mnuToolsApp.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 22))
                        {
                            mnuToolsAppSCH.Enabled = false;
                        }

                        if (!objOp.allowedOperation(ref UserOperations, 23))
                        {
                            mnuToolsGroupSettings.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 24))
                        {
                            mnuToolsClientSettings.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 25))
                        {
                            mnuToolsCopy.Enabled = false;
                        }
                    }

                }
                else if (strMenu == "cmnuContext")
                {
                    // Context menu. The selection is resolved as for the File and Tools menus, but
                    // there is no operation-6 check here, so an index-0 tree node keeps its
                    // TeacherId.
                    if (this.ActiveControl.Name == "lvwBC")
                    {
                        if (lvwBC.FocusedItem != null)
                        {

                            ///Focused list view item is a Teacher or an Assigned Computer
                            if (lvwBC.FocusedItem.ImageIndex == 1)
                            {
                                TeacherId = System.Convert.ToInt32(lvwBC.FocusedItem.Tag);
                                GroupId = 0;
                            }
                            //Focused list view item is a Group or an User Group
                            else if (lvwBC.FocusedItem.ImageIndex == 3 || lvwBC.FocusedItem.ImageIndex == 4)
                            {
                                TeacherId = 0;
                                GroupId = System.Convert.ToInt32(lvwBC.FocusedItem.Tag);
                                if (lvwBC.FocusedItem.ImageIndex == 3)
                                {
                                    ///Focused list view item is a Group
                                    userComputer = true;
                                }
                            }

                        }
                    }
                    else if (this.ActiveControl.Name == "tvwBC")
                    {
                        if (tvwBC.SelectedNode != null)
                        {

                            ///Selected tree view node is a Teacher or Assigned System
                            if (tvwBC.SelectedNode.ImageIndex == 1 || tvwBC.SelectedNode.ImageIndex == 0)
                            {
                                TeacherId = System.Convert.ToInt32(tvwBC.SelectedNode.Tag);
                                GroupId = 0;
                                if (tvwBC.SelectedNode.ImageIndex == 0)
                                {
                                    // An index-0 teacher node starts with Delete disabled. For
                                    // role 1, the later operation-0 assignment in the teacher
                                    // branch replaces this value.
                                    mnuDelete.Enabled = false;
                                }

                            }
                            ///Selected tree view node is a Group or User Group
                            else if (tvwBC.SelectedNode.ImageIndex == 3 || tvwBC.SelectedNode.ImageIndex == 4)
                            {
                                TeacherId = 0;
                                GroupId = System.Convert.ToInt32(tvwBC.SelectedNode.Tag);

                                if (tvwBC.SelectedNode.ImageIndex == 3)
                                {
                                    userComputer = true;
                                }
                            }

                        }
                    }

                    // Teacher selected: the context menu mirrors the Tools menu's teacher branch.
                    // Add, Rename, Delete and Properties are also handled here, because this menu
                    // combines file and tool actions.
                    if (TeacherId != 0)
                    {


                        // These are enabled before any permission check. For role 1, the final
                        // pass disables them when operation 3 is missing.
                        mnuInternet.Enabled = true;
                        mnuInternetON.Enabled = true;
                        mnuInternetOFF.Enabled = true;
                        mnuTimer.Enabled = true;

                        mnuServices.Visible = true;
                        toolStripSeparator28.Visible = true;
                        mnuShutdown.Visible = true;
                        mnuRestart.Visible = true;
                        mnuBoot.Visible = true;
                        mnuShutdown.Enabled = true;
                        mnuRestart.Enabled = true;
                        mnuBoot.Enabled = true;
                        toolStripSeparator29.Visible = false;
                        mnuGSI.Visible = false;



                        toolStripSeparator30.Visible = true;
                        mnuBlockFloppy.Visible = true;
                        mnuBlockCD.Visible = true;
                        mnuBlockUSB.Visible = true;
                        mnuLock.Visible = true;
                        mnuBlockFloppy.Enabled = true;
                        mnuBlockCD.Enabled = true;
                        mnuBlockUSB.Enabled = true;
                        mnuLock.Enabled = true;

                        mnuURLfilter.Visible = true;
                        mnuURLfilter.Enabled = true;
                        toolStripSeparator33.Visible = true;
                        mnuApp.Visible = true;
                        mnuApp.Enabled = true;
                        mnuAppSCH.Enabled = true;
                        mnuAppSCH.Visible = true;
                        toolStripSeparator34.Visible = true;
                        mnuGroupSettings.Enabled = true;
                        mnuGroupSettings.Visible = true;
                        mnuCopy.Visible = true;
                        mnuCopy.Enabled = true;
                        mnuClientSettings.Visible = true;
                        mnuClientSettings.Enabled = true;
                        toolStripSeparator36.Visible = true;
                        mnuProperties.Enabled = true;
                        mnuShtSch.Visible = true;
                        mnuShtSch.Enabled = true;
                        toolStripSeparator47.Visible = true;





                        // The same bit tests and captions as the Tools menu, written to the
                        // context menu's own items.
                        LOCK = m_objBlock.getLock(TeacherId, GroupId);


                        if (System.Convert.ToBoolean(LOCK & m_INTCOMPUTERLOCK))
                        {
                            mnuLock.Text = "Unlock Computer";
                        }
                        else
                        {
                            mnuLock.Text = "Lock Computer";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_INTFLOPPYLOCK))
                        {
                            mnuBlockFloppy.Text = "Unblock Floppy Drive";
                        }
                        else
                        {
                            mnuBlockFloppy.Text = "Block Floppy Drive";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_cINTCDLOCK))
                        {
                            mnuBlockCD.Text = "Unblock CD Drive";
                        }
                        else
                        {
                            mnuBlockCD.Text = "Block CD Drive";
                        }


                        if (System.Convert.ToBoolean(LOCK & m_cINTUSBLOCK))
                        {
                            mnuBlockUSB.Text = "Unblock USB Drive";
                        }
                        else
                        {
                            mnuBlockUSB.Text = "Block USB Drive";
                        }



                        // For a teacher, the schedule item stays enabled in every case, as in the
                        // Tools menu.
                        GroupSCH = getSchedule(TeacherId, GroupId);

                        if (GroupSCH == 0)
                        {
                            mnuInternetON.Checked = false;
                            mnuInternetOFF.Checked = true;
                            mnuInternetSCH.Checked = false;
                            mnuInternetSCH.Enabled = true;
                            mnuTimer.Checked = false;
                            mnuClear.Enabled = true;
                        }
                        else if (GroupSCH == 1)
                        {
                            mnuInternetON.Checked = true;
                            mnuInternetOFF.Checked = false;
                            mnuInternetSCH.Checked = false;
                            mnuInternetSCH.Enabled = true;
                            mnuTimer.Checked = false;
                            mnuClear.Enabled = false;
                        }
                        else if (GroupSCH == 2)
                        {
                            mnuInternetON.Checked = false;
                            mnuInternetOFF.Checked = false;
                            mnuInternetSCH.Checked = true;
                            mnuInternetSCH.Enabled = true;
                            mnuTimer.Checked = false;
                            mnuClear.Enabled = true;
                        }
                        else
                        {
                            mnuInternetON.Checked = false;
                            mnuInternetOFF.Checked = false;
                            mnuInternetSCH.Checked = false;
                            mnuInternetSCH.Enabled = true;
                            mnuTimer.Checked = true;
                            mnuClear.Enabled = true;
                        }


                        // mnuAppSCH was enabled a few steps earlier in this branch, so state 1
                        // always checks it here.
                        iRet = getAppBlockerState(TeacherId);

                        switch (iRet)
                        {
                            case 0:
                                mnuAppSCH.Checked = false;
                                break;
                            case 1:
                                if (mnuAppSCH.Enabled == true)
                                {
                                    mnuAppSCH.Checked = true;
                                }
                                break;
                        }


                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            mapGrp = objSHset.internetSettingUser(TeacherId, GroupId);
                        }
                        else
                        {
                            mapGrp = objSHset.internetSetting(TeacherId, GroupId);
                        }

                        // Always true within the teacher branch. Apply is enabled unless mapGrp is
                        // 1.
                        if (TeacherId != 0)
                        {
                            mnuInherit.Visible = false;
                            mnuApply.Visible = true;
                            if (mapGrp == 1)
                            {
                                mnuApply.Enabled = false;
                            }
                            else
                            {
                                mnuApply.Enabled = true;
                            }
                        }


                        // For role 1, Add, Rename and Delete all follow operation 0. This
                        // overrides the Delete disable applied to an index-0 node during
                        // selection.
                        if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                        {
                            mnuAdd.Enabled = objOp.allowedOperation(ref UserOperations, 0);
                            mnuRename.Enabled = objOp.allowedOperation(ref UserOperations, 0);
                            mnuDelete.Enabled = objOp.allowedOperation(ref UserOperations, 0);
                        }
                        else
                        {
                            mnuAdd.Enabled = true;
                            mnuRename.Enabled = true;
                            // A teacher whose id is 1 skips this assignment. Delete then keeps the
                            // value set during selection (false for an index-0 node) or whatever
                            // an earlier call left.
                            if (TeacherId != 1)
                            {
                                mnuDelete.Enabled = true;
                            }
                        }

                        
                    }
                    else if (GroupId != 0)
                    {
                        // Group selected: items are first shown and enabled broadly, then narrowed
                        // by userComputer below and by the permission pass at the end.
                        mnuInternet.Enabled = true;
                        mnuInternetON.Enabled = true;
                        mnuInternetOFF.Enabled = true;
                        mnuTimer.Enabled = true;

                        mnuServices.Visible = true;
                        mnuShutdown.Visible = true;
                        mnuRestart.Visible = true;
                        mnuBoot.Visible = true;
                        mnuShutdown.Enabled = true;
                        mnuRestart.Enabled = true;
                        mnuBoot.Enabled = true;
                        toolStripSeparator29.Visible = false;
                        mnuGSI.Visible = false;

                        mnuBlockFloppy.Visible = true;
                        mnuBlockCD.Visible = true;
                        mnuBlockUSB.Visible = true;
                        mnuLock.Visible = true;
                        mnuBlockFloppy.Enabled = true;
                        mnuBlockCD.Enabled = true;
                        mnuBlockUSB.Enabled = true;
                        mnuLock.Enabled = true;

                        // The teacher-only items are hidden but not disabled, so their Enabled
                        // state carries over to the next teacher selection, where the teacher
                        // branch resets it anyway.
                        mnuURLfilter.Visible = false;
                        toolStripSeparator33.Visible = false;
                        mnuApp.Visible = false;
                        mnuAppSCH.Visible = false;
                        toolStripSeparator34.Visible = false;
                        mnuGroupSettings.Visible = false;
                        mnuCopy.Visible = false;
                        mnuClientSettings.Visible = false;
                        toolStripSeparator36.Visible = false;
                        mnuProperties.Enabled = true;
                        mnuShtSch.Visible = false;
                        toolStripSeparator47.Visible = false;




                        // Queried with TeacherId 0, so the captions reflect the group's lock bits.
                        LOCK = m_objBlock.getLock(TeacherId, GroupId);


                        if (System.Convert.ToBoolean(LOCK & m_INTCOMPUTERLOCK))
                        {
                            mnuLock.Text = "Unlock Computer";
                        }
                        else
                        {
                            mnuLock.Text = "Lock Computer";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_INTFLOPPYLOCK))
                        {
                            mnuBlockFloppy.Text = "Unblock Floppy Drive";
                        }
                        else
                        {
                            mnuBlockFloppy.Text = "Block Floppy Drive";
                        }

                        if (System.Convert.ToBoolean(LOCK & m_cINTCDLOCK))
                        {
                            mnuBlockCD.Text = "Unblock CD Drive";
                        }
                        else
                        {
                            mnuBlockCD.Text = "Block CD Drive";
                        }


                        if (System.Convert.ToBoolean(LOCK & m_cINTUSBLOCK))
                        {
                            mnuBlockUSB.Text = "Unblock USB Drive";
                        }
                        else
                        {
                            mnuBlockUSB.Text = "Block USB Drive";
                        }



                        // The same mapping as the teacher branch, but with the schedule item
                        // disabled in every case.
                        GroupSCH = getSchedule(TeacherId, GroupId);

                        if (GroupSCH == 0)
                        {
                            mnuInternetON.Checked = false;
                            mnuInternetOFF.Checked = true;
                            mnuInternetSCH.Checked = false;
                            mnuInternetSCH.Enabled = false;
                            mnuTimer.Checked = false;
                            mnuClear.Enabled = true;
                        }
                        else if (GroupSCH == 1)
                        {
                            mnuInternetON.Checked = true;
                            mnuInternetOFF.Checked = false;
                            mnuInternetSCH.Checked = false;
                            mnuInternetSCH.Enabled = false;
                            mnuTimer.Checked = false;
                            mnuClear.Enabled = false;
                        }
                        else if (GroupSCH == 2)
                        {
                            mnuInternetON.Checked = false;
                            mnuInternetOFF.Checked = false;
                            mnuInternetSCH.Checked = true;
                            mnuInternetSCH.Enabled = false;
                            mnuTimer.Checked = false;
                            mnuClear.Enabled = true;
                        }
                        else
                        {
                            mnuInternetON.Checked = false;
                            mnuInternetOFF.Checked = false;
                            mnuInternetSCH.Checked = false;
                            mnuInternetSCH.Enabled = false;
                            mnuTimer.Checked = true;
                            mnuClear.Enabled = true;
                        }






                        // The schedule item ends disabled for groups, whichever case ran above.
                        mnuInternetSCH.Enabled = false;
                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            mapGrp = objSHset.internetSettingUser(TeacherId, GroupId);
                        }
                        else
                        {
                            mapGrp = objSHset.internetSetting(TeacherId, GroupId);
                        }
                        // Inherit is shown instead of Apply and is enabled only when mapGrp is 1.
                        mnuInherit.Visible = true;
                        mnuApply.Visible = false;
                        if (mapGrp == 1)
                        {
                            mnuInherit.Enabled = true;
                        }
                        else
                        {
                            mnuInherit.Enabled = false;
                        }
                        // Image index 4 keeps Boot only and allows Delete. Index 3 shows the
                        // services, power, GSI and lock items and forbids Delete, matching the
                        // File menu's group rule.
                        if (!userComputer)
                        {
                            mnuServices.Visible = false;
                            toolStripSeparator28.Visible = false;
                            mnuShutdown.Visible = false;
                            mnuRestart.Visible = false;
                            mnuBoot.Visible = true;
                            toolStripSeparator29.Visible = false;
                            toolStripSeparator30.Visible = false;
                            mnuGSI.Visible = false;
                            mnuBlockFloppy.Visible = false;
                            mnuBlockCD.Visible = false;
                            mnuBlockUSB.Visible = false;
                            mnuLock.Visible = false;
                            mnuDelete.Enabled = true;
                        }
                        else
                        {
                            mnuServices.Visible = true;
                            toolStripSeparator28.Visible = true;
                            mnuBoot.Visible = false;
                            mnuShutdown.Visible = true;
                            mnuRestart.Visible = true;
                            toolStripSeparator29.Visible = true;




                            // The same GSI rule as the Tools menu: with g_INTBCMODE 1, it is
                            // enabled only when exactly one user login is counted.
                            if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                            {
                                if (objNode.getUserLoginCount(GroupId) == 1)
                                {
                                    mnuGSI.Enabled = true;
                                    mnuGSI.Visible = true;
                                }
                                else
                                {
                                    mnuGSI.Enabled = false;
                                    mnuGSI.Visible = true;
                                }
                            }
                            else
                            {
                                mnuGSI.Enabled = true;
                                mnuGSI.Visible = true;
                            }

                            toolStripSeparator30.Visible = true;
                            mnuBlockFloppy.Visible = true;
                            mnuBlockCD.Visible = true;
                            mnuBlockUSB.Visible = true;
                            mnuLock.Visible = true;
                            mnuDelete.Enabled = false;
                        }

                        // With g_INTBCMODE 1, group rename is off. For role 1, the permission pass
                        // below can still turn it off when the mode allows it.
                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            mnuRename.Enabled = false;
                        }
                        else
                        {
                            mnuRename.Enabled = true;
                        }

                         // Groups never get Add in the context menu.
                         mnuAdd.Enabled = false;
                    }


                  


                    // Role-1 permission pass for the context menu. It uses the same operation
                    // numbers as the Tools pass, plus operation 0 for Rename.
                    if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                    {
                        mnuServices.Enabled = objOp.allowedOperation(ref UserOperations, 1);

                        // Only Rename is tested against operation 0 here. Delete and Add keep the
                        // values set in the branch above.
                        if (!objOp.allowedOperation(ref UserOperations, 0))
                        {
                            mnuRename.Enabled = false;
                        }

                        ///check is internet control enabled
                        if (!objOp.allowedOperation(ref UserOperations, 3))
                        {
                            // Missing operation 3 disables every internet item at once, including
                            // Apply, Inherit and Clear.
                            mnuInternet.Enabled = false;
                            mnuInternetON.Enabled = false;
                            mnuInternetOFF.Enabled = false;
                            mnuInternetSCH.Enabled = false;
                            mnuTimer.Enabled = false;
                            mnuApply.Enabled = false;
                            mnuInherit.Enabled = false;
                            mnuClear.Enabled = false;
                        }


                        // Operation 4 controls Shutdown, Restart and Boot.
                        if (!objOp.allowedOperation(ref UserOperations, 4))
                        {
                            mnuShutdown.Enabled = false;
                            mnuRestart.Enabled = false;
                            mnuBoot.Enabled = false;
                        }

                        // Operation 31 controls the shutdown schedule item.
                        if (!objOp.allowedOperation(ref UserOperations, 31))
                        {
                            mnuShtSch.Enabled = false;
                        }


                        // Operation 5 controls the lock and drive-block items, whatever caption
                        // they show.
                        if (!objOp.allowedOperation(ref UserOperations, 5))
                        {
                            mnuLock.Enabled = false;
                            mnuBlockFloppy.Enabled = false;
                            mnuBlockCD.Enabled = false;
                            mnuBlockUSB.Enabled = false;
                        }


                        // Operations 10, 16, 22, 23, 24 and 25 control URL filter, App, AppSCH,
                        // Group Settings, Client Settings and Copy in turn. These items are hidden
                        // for groups, so the checks only matter for teacher selections.
                        if (!objOp.allowedOperation(ref UserOperations, 10))
                        {
                            mnuURLfilter.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 16))
                        {
                            mnuApp.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 22))
                        {
                            mnuAppSCH.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 23))
                        {
                            mnuGroupSettings.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 24))
                        {
                            mnuClientSettings.Enabled = false;
                        }


                        if (!objOp.allowedOperation(ref UserOperations, 25))
                        {
                            mnuCopy.Enabled = false;
                        }


                    }

                }
                else if (strMenu == "mnuAdv")
                {
                    // Advanced menu: only role 1 changes anything. For other roles, the Users,
                    // Remote, Get Clients and Import items keep their state. The items are reached
                    // through comn.config.g_frmBC rather than through this instance.
                    if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                    {
                        // The operation list is fetched again here, although it was already loaded
                        // at the start of the call.
                        UserOperations = objOp.getUserOperations(comn.config.g_INTOPERATOR);
                        // Operation 9 controls the Users item. Denying it also hides
                        // toolStripSeparator14, which Remote may turn back on.
                        if (!objOp.allowedOperation(ref UserOperations, 9))
                        {
                            comn.config.g_frmBC.mnuAdvUsers.Enabled = false;
                            comn.config.g_frmBC.mnuAdvUsers.Visible = false;
                            comn.config.g_frmBC.toolStripSeparator14.Visible = false;
                        }
                        else
                        {
                            comn.config.g_frmBC.mnuAdvUsers.Enabled = true;
                            comn.config.g_frmBC.mnuAdvUsers.Visible = true;
                            // From here on, mnuExists records that some item above is visible.
                            // Each later separator is shown only when it would sit below a visible
                            // item.
                            mnuExists = true;
                        }

                        // Denying operation 28 hides toolStripSeparator14 again, even when Users
                        // is visible. When it is allowed, the separator follows mnuExists. For
                        // example, with 9 denied and 28 allowed, the separator stays hidden,
                        // Remote is shown and mnuExists becomes true.
                        if (!objOp.allowedOperation(ref UserOperations, 28))
                        {
                            comn.config.g_frmBC.mnuAdvRemote.Visible = false;
                            comn.config.g_frmBC.mnuAdvRemote.Enabled = false;
                            comn.config.g_frmBC.toolStripSeparator14.Visible = false;
                        }
                        else
                        {
                            if (mnuExists)
                            {
                                comn.config.g_frmBC.toolStripSeparator14.Visible = true;
                            }
                            else
                            {
                                comn.config.g_frmBC.toolStripSeparator14.Visible = false;
                            }
                            comn.config.g_frmBC.mnuAdvRemote.Enabled = true;
                            comn.config.g_frmBC.mnuAdvRemote.Visible = true;
                            mnuExists = true;
                        }




                        // Operation 29 controls Get Clients. Continuing the example, once Remote
                        // is visible, allowing 29 shows toolStripSeparator42 above Get Clients.
                        if (!objOp.allowedOperation(ref UserOperations, 29))
                        {
                            comn.config.g_frmBC.mnuGetClients.Visible = false;
                            comn.config.g_frmBC.mnuGetClients.Enabled = false;
                            comn.config.g_frmBC.toolStripSeparator42.Visible = false;
                        }
                        else
                        {
                            if (mnuExists)
                            {
                                comn.config.g_frmBC.toolStripSeparator42.Visible = true;
                            }
                            else
                            {
                                comn.config.g_frmBC.toolStripSeparator42.Visible = false;
                            }
                            comn.config.g_frmBC.mnuGetClients.Enabled = true;
                            comn.config.g_frmBC.mnuGetClients.Visible = true;
                            mnuExists = true;
                        }


                        // Operation 27 shows Import only when g_INTBCMODE is 1. In the other mode,
                        // Import and its separator stay hidden even for operators who have the
                        // permission.
                        if (!objOp.allowedOperation(ref UserOperations, 27))
                        {
                            comn.config.g_frmBC.mnuToolsImport.Visible = false;
                            comn.config.g_frmBC.toolStripSeparator18.Visible = false;
                        }
                        else
                        {
                            if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                            {
                                if (mnuExists)
                                {
                                    comn.config.g_frmBC.toolStripSeparator18.Visible = true;
                                }
                                else
                                {
                                    comn.config.g_frmBC.toolStripSeparator18.Visible = false;
                                }

                                comn.config.g_frmBC.mnuToolsImport.Visible = true;
                                mnuExists = true;
                            }
                            else
                            {
                                comn.config.g_frmBC.mnuToolsImport.Visible = false;
                                comn.config.g_frmBC.toolStripSeparator18.Visible = false;
                            }
                        }







                    }


                }

            }
            catch (Exception ex)
            {
                // Writes the exception's HRESULT, message and stack trace as an error entry, then
                // throws the same exception on, so the caller still sees the failure.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;

            }
            finally
            {
                // Runs on both success and failure. It clears the local reference to the
                // operations helper created at the start.
                objOp = null;
            }

        }
	}

}
