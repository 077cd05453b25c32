Partial Class mfrmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents OpenConfigFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenVelvonoNetFolderToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetBlockSizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActivateWELREVELToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ImgListLight As ImageList
    Public WithEvents ImgListRelay As ImageList
    Friend WithEvents RelaysTestScreenLayoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowSiloEventsLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplaySiloEventsTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CollectSiloEventsDataToolStripMenuItem As ToolStripMenuItem
End Class
