Imports System.IO
Module Config

    ''' <summary>
    ''' Each switch has a space on both sides, so switches can be joined into one argument string
    ''' without adding separators.
    ''' </summary>
    Public Const g_cSTRNORMAL = " -normal "
    Public Const g_cSTRAUTO = " -auto "
    Public Const g_cSTRSILENT = " -silent "
    Public Const g_cSTRSTART = " -start "
    Public Const g_cSTRALIAS = " -aliases "
    Public Const g_cSTRMODE = " -mode "
    Public Const g_cSTRCOMPUTERMODE = " computer"
    Public Const g_cSTRUSERMODE = " user"
    Public g_strOldVersion As String
    Public g_strNewVersion As String
    Public g_cSTRMSGTITLE As String = "BrowseControl Database Updater"
    Public g_cINTDEFAULTDBPORT As Int32 = 3050

    ''' <summary>
    ''' These paths are fixed when the module is first used, relative to the folder of the running
    ''' executable. The FileInfo and DirectoryInfo objects below are built from them at the same
    ''' moment.
    ''' </summary>
    Public m_cSTROLDDBPATH As String = Application.StartupPath & "\CWBCFBDB.GDB"
    Public m_oldDBFile As New System.IO.FileInfo(m_cSTROLDDBPATH)
    Public m_cSTRNEWDBPATH As String = Application.StartupPath & "\CWBCFBDB.NEW"
    Public m_newDBFile As New System.IO.FileInfo(m_cSTRNEWDBPATH)

    ''' <summary>
    ''' Backup folder beside the executable.
    ''' </summary>
    Public m_CSTRBACKUPDBPATH As String = Application.StartupPath & "\Backup"
    Public m_backupDBDir As New System.IO.DirectoryInfo(m_CSTRBACKUPDBPATH)
End Module
