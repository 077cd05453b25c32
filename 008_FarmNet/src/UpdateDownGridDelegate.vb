''' <summary>
''' Brings a table's lower-grid update onto the thread of the window that shows it (mfrmMain,
''' frmSet, FrmHotKeys: UpdateDownGrid).
''' </summary>
Public Delegate Sub UpdateDownGridDelegate(ByVal DownGridProperties As DalnoMex.GridProperties)
