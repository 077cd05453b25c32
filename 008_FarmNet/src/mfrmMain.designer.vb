Partial Class mfrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Public WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Public WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MainScreenPanel As System.Windows.Forms.Panel
    Friend WithEvents SettingTablesScreenPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMainScreen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSetting As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnVision As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRelay As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAlarm As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnHotKeys As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSet As System.Windows.Forms.ToolStripButton
    Public WithEvents btnGraph As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCollect As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnHistoryBrowse As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnUploadSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDownloadSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSendTo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnModem As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnTwitter As System.Windows.Forms.ToolStripButton
    Friend WithEvents HotKey0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotKey1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotKey2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotKey3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotKey4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotKey5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotKey6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NetworkSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideShowColumnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
