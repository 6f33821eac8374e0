/*
 * Handles the console form's menu, toolbar and popup events, so each operator action runs from the
 * menu item through a confirmation prompt to a send routine. The target depends on which control
 * is active: the list view lvwBC (which needs a focused item) or the tree view tvwBC. Power
 * actions go to sendShutDownData or sendCommanddata. Drive blocking and computer locking go
 * through BlockAndLock, which reads the target's current lock flags from m_objBlock, sets or
 * clears one bit, stores the new value and sends an "LCK" message over comn.config.g_sktConsole.
 * Every handler logs failures with clsLogToFile, and several treat one particular HRESULT as a
 * removed group or computer and reload the console with menuRefresh.
 */
using BrowseControl.cls;
using BrowseControl.comn;
using System;
using System.ComponentModel;
using System.Windows.Forms;


namespace BrowseControl
{
    public partial class frmBrowseControl : System.Windows.Forms.Form
    {
        #region Other Non-Toolbar Event Procedures

        /// <summary>
        /// Asks for confirmation and then sends the "SHT" command with g_cINTSHUTDOWN. When the
        /// list view is active, the prompt appears only if an item has focus, so with no focused
        /// item the click does nothing. When any other control is active, the prompt always
        /// appears. If ActiveControl is null, the Name lookup throws, and the catch below logs and
        /// shows the error.
        /// </summary>
        private void mnuShutdown_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                DialogResult objResult;//hold message returned from msg box

                if (this.ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {

                        // Runs before the prompt, so it happens even if the operator then answers
                        // No.
                        this.AvoidListMultipleSelection();

                        objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to shutdown the computer(s)?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                        // The test is "not No" rather than "Yes". A YesNo box can return only
                        // those two values, so the command is sent on Yes.
                        if (objResult != System.Windows.Forms.DialogResult.No)
                        {
                            sendShutDownData("SHT", comn.config.g_cINTSHUTDOWN);
                        }
                    }
                }
                else
                {
                    // This path checks no selection before prompting. The same call as in the
                    // list-view branch is made, so the send routine gets identical arguments
                    // either way.
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to shutdown the computer(s)?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        sendShutDownData("SHT", comn.config.g_cINTSHUTDOWN);
                    }
                }
            }
            catch (Exception ex)
            {
                // The log line holds the HRESULT, a colon, the message, a newline and the stack
                // trace. The box shows the same text without the stack trace.
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Follows the same flow as mnuShutdown_Click and sends the same "SHT" code. Only the
        /// second argument differs, g_cINTRESTART instead of g_cINTSHUTDOWN, so that value alone
        /// tells restart from shutdown.
        /// </summary>
        private void mnuRestart_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                DialogResult objResult;//hold message returned from msg box

                if (this.ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {

                        this.AvoidListMultipleSelection();

                        objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to restart the computer(s)?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                        if (objResult != System.Windows.Forms.DialogResult.No)
                        {
                            sendShutDownData("SHT", comn.config.g_cINTRESTART);
                        }
                    }
                }
                else
                {
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to restart the computer(s)?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        sendShutDownData("SHT", comn.config.g_cINTRESTART);
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Uses the same confirmation flow but sends the "WOL" code through sendCommanddata, which
        /// takes no second argument, unlike the shutdown and restart path.
        /// </summary>
        private void mnuBoot_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                DialogResult objResult;//hold message returned from msg box

                if (this.ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {

                        this.AvoidListMultipleSelection();

                        objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to boot up computer(s)?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                        if (objResult != System.Windows.Forms.DialogResult.No)
                        {
                            sendCommanddata("WOL");
                        }
                    }
                }
                else
                {
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to boot up computer(s)?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        sendCommanddata("WOL");
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }


        /// <summary>
        /// Unlike the power actions, this asks for no confirmation and checks no focused item or
        /// active control before calling sendCommanddataGSI.
        /// </summary>
        private void mnuGSI_Click(System.Object sender, System.EventArgs e)
        {

            try
            {
                sendCommanddataGSI();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }


        /// <summary>
        /// Passes its own menu item so that BlockAndLock can pick block or unblock from the item's
        /// current Text. BlockAndLock logs and rethrows, so an error reaching this catch is written
        /// to the log a second time here.
        /// </summary>
        private void mnuBlockFloppy_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                BlockAndLock(ref mnuBlockFloppy);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                // Compares the HRESULT with one fixed value. On a match, the operator is told the
                // group or computer was removed, and menuRefresh reloads the console. Any other
                // error shows the HRESULT and the message.
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    menuRefresh();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Works out the target from the active control, reads its current flags with getLock, and
        /// builds the new value cInt by setting or clearing one bit. It then confirms with the
        /// operator and, for a group, calls SubLock. Finally it stores the value with updateLock
        /// and sends an "LCK" message built by dataProcess.getLockData. The new value is narrowed
        /// with Convert.ToInt16, so a value outside -32768..32767 throws OverflowException before
        /// anything is stored or sent. The ref parameter only passes the item and is never
        /// reassigned.
        /// </summary>
        private void BlockAndLock(ref System.Windows.Forms.ToolStripMenuItem mnu)
        {
            // Both ids start at 0 and stay 0 if the selection matches none of the image indexes
            // below. In that case getLock, updateLock and getLockData receive "0" for both ids.
            int intComputers = 0;
            int intGroups = 0;
            int intState = 0;
            DialogResult objResult;
            int cInt = 0;

            try
            {

                //get appropriate block for the selected node
                if (this.ActiveControl.Name == "lvwBC")
                {
                    // If the list view is active but no item has focus, the method returns
                    // without doing anything.
                    if (lvwBC.FocusedItem != null)
                    {

                        this.AvoidListMultipleSelection();

                        // The image index decides how the Tag is read: index 1 gives a group id,
                        // and index 3 or 4 gives a computer id. At most one of the two ids ends up
                        // nonzero. Convert.ToInt32 throws on a Tag that is not numeric, and that
                        // exception is logged and rethrown below.
                        if (lvwBC.FocusedItem.ImageIndex == 1)
                        {
                            intGroups = Convert.ToInt32(lvwBC.FocusedItem.Tag);
                            intComputers = 0;
                        }
                        else if (lvwBC.FocusedItem.ImageIndex == 3 || lvwBC.FocusedItem.ImageIndex == 4)
                        {
                            intGroups = 0;
                            intComputers = Convert.ToInt32(lvwBC.FocusedItem.Tag);
                        }
                    }
                    else
                    {
                        return;
                    }
                }
                else if (this.ActiveControl.Name == "tvwBC" && tvwBC.SelectedNode != null)
                {
                    // The tree also treats image index 0 as a group id. The context-menu code
                    // calls that index the base group, and the list-view branch above does not
                    // check it.
                    if (tvwBC.SelectedNode.ImageIndex == 1 || tvwBC.SelectedNode.ImageIndex == 0)
                    {
                        intGroups = Convert.ToInt32(tvwBC.SelectedNode.Tag);
                        intComputers = 0;
                    }
                    else if (tvwBC.SelectedNode.ImageIndex == 3 || tvwBC.SelectedNode.ImageIndex == 4)
                    {
                        intGroups = 0;
                        intComputers = Convert.ToInt32(tvwBC.SelectedNode.Tag);
                    }

                }
                else if (this.ActiveControl.Name == "tvwBC")
                {
                    return;
                }

                // intState holds the target's current flag bits, and each drive or lock option
                // below changes exactly one bit of it.
                intState = m_objBlock.getLock(intGroups, intComputers);

                // The action is chosen by comparing the trimmed menu text with these exact labels.
                // Both the context-menu items and the toolbar items must therefore carry one of
                // these strings.
                if (mnu.Text.Trim() == "Block Floppy Drive")
                {
                    // A bitwise OR sets only the floppy bit and leaves the others unchanged. For
                    // example, with state 5 (binary 101) and a flag of 2, the result is 7 (binary
                    // 111). A bit that is already set stays set.
                    cInt = intState | m_INTFLOPPYLOCK;
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to block the floppy drive?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        // Only a group target calls SubLock here, with true meaning block. A
                        // single computer is handled only by the updateLock and send steps after
                        // the chain.
                        if (intGroups > 0)
                        {
                            m_objBlock.SubLock(intGroups, m_INTFLOPPYLOCK, true);
                        }
                    }
                    else
                    {
                        // Answering No returns before updateLock and the send, so neither the
                        // stored flags nor the clients change.
                        return;
                    }
                }
                else if (mnu.Text.Trim() == "Unblock Floppy Drive")
                {
                    // -1 ^ flag flips every bit, which gives the complement of the flag, and the
                    // AND then clears only that bit. For example, with state 7 and a flag of 2, -1
                    // ^ 2 is -3 (all ones except bit 1), and 7 & -3 is 5. A bit that is already
                    // clear stays clear.
                    cInt = intState & (-1 ^ m_INTFLOPPYLOCK);
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to unblock the floppy drive?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        if (intGroups > 0)
                        {
                            // SubLock receives false here, the unblock counterpart of the true
                            // passed in the block branch.
                            m_objBlock.SubLock(intGroups, m_INTFLOPPYLOCK, false);
                        }
                    }
                    else
                    {
                        return;
                    }
                }
                else if (mnu.Text.Trim() == "Block CD Drive")
                {
                    // This branch works like the floppy branch but uses the m_cINTCDLOCK bit, so
                    // blocking the CD leaves any floppy or USB bit in intState as it was.
                    cInt = intState | m_cINTCDLOCK;
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to block the CD drive?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        if (intGroups > 0)
                        {
                            m_objBlock.SubLock(intGroups, m_cINTCDLOCK, true);
                        }
                    }
                    else
                    {
                        return;
                    }
                }
                else if (mnu.Text.Trim() == "Unblock CD Drive")
                {
                    // Clears only the CD bit with the same complement-and-AND used for the floppy
                    // drive.
                    cInt = intState & (-1 ^ m_cINTCDLOCK);
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to unblock the CD drive?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        if (intGroups > 0)
                        {
                            m_objBlock.SubLock(intGroups, m_cINTCDLOCK, false);
                        }
                    }
                    else
                    {
                        return;
                    }
                }
                else if (mnu.Text.Trim() == "Block USB Drive")
                {
                    // Sets the m_cINTUSBLOCK bit. Because every option ORs into the same intState,
                    // several drives can be blocked at once in one value.
                    cInt = intState | m_cINTUSBLOCK;
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to block the USB drive?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        if (intGroups > 0)
                        {
                            m_objBlock.SubLock(intGroups, m_cINTUSBLOCK, true);
                        }
                    }
                    else
                    {
                        return;
                    }
                }
                else if (mnu.Text.Trim() == "Unblock USB Drive")
                {
                    // Clears only the USB bit, leaving the floppy, CD and computer-lock bits as
                    // they were.
                    cInt = intState & (-1 ^ m_cINTUSBLOCK);
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to unblock the USB drive?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        if (intGroups > 0)
                        {
                            m_objBlock.SubLock(intGroups, m_cINTUSBLOCK, false);
                        }
                    }
                    else
                    {
                        return;
                    }
                }
                else if (mnu.Text.Trim() == "Lock Computer")
                {
                    // The computer lock is stored in the same value as the drive blocks, so
                    // locking or unlocking a computer keeps its drive settings.
                    cInt = intState | m_INTCOMPUTERLOCK;
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to lock the computer(s)?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        if (intGroups > 0)
                        {
                            m_objBlock.SubLock(intGroups, m_INTCOMPUTERLOCK, true);
                        }
                    }
                    else
                    {
                        return;
                    }
                }
                else if (mnu.Text.Trim() == "Unlock Computer")
                {
                    // Clears the m_INTCOMPUTERLOCK bit with the same complement-and-AND pattern as
                    // the unblock branches.
                    cInt = intState & (-1 ^ m_INTCOMPUTERLOCK);
                    objResult = System.Windows.Forms.MessageBox.Show("Are you sure you want to unlock the computer(s)?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);

                    if (objResult != System.Windows.Forms.DialogResult.No)
                    {
                        if (intGroups > 0)
                        {
                            m_objBlock.SubLock(intGroups, m_INTCOMPUTERLOCK, false);
                        }
                    }
                    else
                    {
                        return;
                    }
                }

                //update lock values in treeview as well as in members of clsLock collection
                m_objBlock.updateLock(intGroups, intComputers, Convert.ToInt16(cInt));

                //send lock data to appropriate client
                comn.func.Send(comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getLockData("LCK", intGroups.ToString(), intComputers.ToString()));
            }
            catch (Exception ex)
            {
                // Logs the error and then rethrows it with a bare throw, which keeps the original
                // stack trace. Each handler that calls this method decides what message to show.
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw;
            }
        }

        /// <summary>
        /// Wraps BlockAndLock for the CD item with the same removed-target check and refresh as
        /// mnuBlockFloppy_Click.
        /// </summary>
        private void mnuBlockCD_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                BlockAndLock(ref mnuBlockCD);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    menuRefresh();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Wraps BlockAndLock for the USB item, handling errors the same way as the floppy and CD
        /// wrappers.
        /// </summary>
        private void mnuBlockUSB_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                BlockAndLock(ref mnuBlockUSB);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    menuRefresh();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Wraps BlockAndLock for the computer-lock item. Whether it locks or unlocks depends on
        /// mnuLock's current Text.
        /// </summary>
        private void mnuLock_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                BlockAndLock(ref mnuLock);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    menuRefresh();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }
        #endregion





        #region Toolbar menu item event procedures

        //{begin} tool menu events
        private void mnuToolsShutdown_Click(System.Object sender, System.EventArgs e)
        {
            // Delegates to the popup-menu handler, so the toolbar shares its confirmation,
            // active-control check and error handling.
            this.mnuShutdown_Click(sender, e);
        }

        private void mnuToolsRestart_Click(System.Object sender, System.EventArgs e)
        {
            this.mnuRestart_Click(sender, e);
        }

        private void mnuToolsBoot_Click(System.Object sender, System.EventArgs e)
        {
            this.mnuBoot_Click(sender, e);
        }

        private void mnuToolsGSI_Click(System.Object sender, System.EventArgs e)
        {
            this.mnuGSI_Click(sender, e);
        }

        private void mnuToolsBlockFloppy_Click(System.Object sender, System.EventArgs e)
        {
            // Calls BlockAndLock directly instead of going through mnuBlockFloppy_Click. The
            // toolbar item's own Text therefore picks block or unblock, and an exception rethrown
            // by BlockAndLock is handled by RunToolBlockAndLock.
            this.RunToolBlockAndLock(ref mnuToolsBlockFloppy);
        }

        private void mnuToolsBlockCD_Click(System.Object sender, System.EventArgs e)
        {
            // Calls BlockAndLock directly with the toolbar CD item, so that item's label must
            // match one of the strings BlockAndLock compares.
            this.RunToolBlockAndLock(ref mnuToolsBlockCD);
        }

        private void mnuToolsBlockUSB_Click(System.Object sender, System.EventArgs e)
        {
            // Calls BlockAndLock with the toolbar USB item through RunToolBlockAndLock, which
            // handles errors.
            this.RunToolBlockAndLock(ref mnuToolsBlockUSB);
        }

        private void mnuToolsLock_Click(System.Object sender, System.EventArgs e)
        {
            // Calls BlockAndLock directly with the toolbar lock item, whose Text chooses between
            // lock and unlock.
            this.RunToolBlockAndLock(ref mnuToolsLock);
        }

        private void RunToolBlockAndLock(ref System.Windows.Forms.ToolStripMenuItem mnu)
        {
            try
            {
                this.BlockAndLock(ref mnu);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    menuRefresh();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        //{end} tool menu events

        //{begin} popup menu events
        private void mnuName_Paint(System.Object sender, System.Windows.Forms.PaintEventArgs e)
        {
            try
            {
                // Calls getNodeName with the menu item each time the item is painted. An error is
                // logged and shown in a message box from inside this paint event.
                getNodeName(mnuName);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        //{end} popup menu events





        //{begin} view menu events
        private void mnuGetClients_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Calls getClients from the View menu. Only the message is shown, while the log
                // also keeps the HRESULT and the stack trace.
                getClients();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }



        //{end} view menu events

        //{begin} tools menu event
        private void mnuToolsCopy_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Calls comn.func.showCopy with 0. The removed-target HRESULT triggers a refresh
                // here too, but that notice uses an error icon, not the information icon used
                // elsewhere.
                comn.func.showCopy(0);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        private void mnuTreeSort_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Each click flips the flag and reloads with the new value, so two clicks bring
                // back the original sort setting.
                this.blnTreeSort = !this.blnTreeSort; //toggle sort value
                menuRefresh(this.blnTreeSort); //to reload the treeview
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
            }
        }
        //{end} tools menu event

        //{begin} context menu events to establish the context
        private void cmnuTree_Opening(System.Object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                //to avoid error setting selectednode to null
                if (tvwBC.SelectedNode == null)
                {
                    // If the tree has no nodes, TopNode is also null. The ImageIndex reads below
                    // then throw, and the catch shows the error as a warning.
                    tvwBC.SelectedNode = tvwBC.TopNode;
                }

                //check to see if a user has operators role to perform administrative actions
                //will be performed if node selected is a group or base group
                //if role does not have permission the add menu will be disabled
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    operations objOperator = new operations();
                    if (tvwBC.SelectedNode.ImageIndex == 0) //basegroup
                    {
                        //add menu will be enabled only if a user is have permission to add
                        this.mnuTreeAddNew.Enabled = objOperator.allowOperation(comn.config.g_INTOPERATOR, (int)operations.enumOperations.rsADD);
                    }

                    else if (!objOperator.allowOperation(comn.config.g_INTOPERATOR, (int)operations.enumOperations.rsUPDATE))
                    {
                        this.mnuTreeAddNew.Enabled = false;
                    }


                    else if (tvwBC.SelectedNode.ImageIndex != 3 && tvwBC.SelectedNode.ImageIndex != 4)
                    {
                        this.mnuTreeAddNew.Enabled = true;
                    }


                    else
                    {
                        this.mnuTreeAddNew.Enabled = false;
                    }
                    objOperator = null;
                }
                else
                {
                    // For any role other than 1, no permission is checked: Add is enabled on every
                    // node except a computer (image index 3 or 4).
                    if (tvwBC.SelectedNode.ImageIndex != 3 && tvwBC.SelectedNode.ImageIndex != 4)
                        this.mnuTreeAddNew.Enabled = true;
                    else
                        this.mnuTreeAddNew.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
            }
        }
        //{end} context menu events

        //{begin} status bar panel event
        private void mnuName_MouseEnter(System.Object sender, System.EventArgs e)
        {
        }

        private void mnuToolsInternet_MouseEnter(System.Object sender, System.EventArgs e)
        {
        }

        private void mnuToolsServices_MouseEnter(System.Object sender, System.EventArgs e)
        {
        }

        private void mnuToolsName_MouseEnter(System.Object sender, System.EventArgs e)
        {
        }

        private void mnuInternet_MouseEnter(System.Object sender, System.EventArgs e)
        {
        }

        private void mnuServices_MouseEnter(System.Object sender, System.EventArgs e)
        {
        }
        //{end} status bar panel event

        //{begin} selectionchanged event of listview
        private void lvwBC_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
        }

        private void tvwBC_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
        }

        //{end} selectionchanged event of listview

        private void mnuViewFind_Click(object sender, EventArgs e)
        {
            try
            {
                // The View menu and the list popup both call getFind, so both open the same
                // search.
                getFind();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        private void mnuListFind_Click(object sender, EventArgs e)
        {
            try
            {
                getFind();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        private void tmrStatus_Tick(object sender, EventArgs e)
        {
            try
            {
                // Shows the date and time from comn.func.getCurDate in short form, using the
                // current culture's format.
                DateTime objCurDate = comn.func.getCurDate();
                this.statusDate.Text = (objCurDate.ToShortDateString() + " " + objCurDate.ToShortTimeString());
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(
                                                System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                                                clsLogToFile.LOGTYPE.bcLogError,
                                                true
                                            );
                // Uses the same removed-target check as the block handlers. Since this runs on
                // every timer tick, a lasting failure here raises a box on each tick.
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    menuRefresh();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }

        }

        private void mnuToolsImport_Click(object sender, EventArgs e)
        {
            try
            {
                // The Import item calls showDomain. Any error is logged in full but shown only as
                // its message.
                showDomain();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

    }
    #endregion
}
