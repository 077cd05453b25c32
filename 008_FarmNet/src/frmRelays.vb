<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmRelays
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblCurrent35 As Label
    Friend WithEvents lblCurrent34 As Label
    Friend WithEvents lblCurrent33 As Label
    Friend WithEvents lblCurrent32 As Label
    Friend WithEvents lblCurrent31 As Label
    Friend WithEvents lblCurrent30 As Label
    Friend WithEvents lblCurrent29 As Label
    Friend WithEvents lblCurrent28 As Label
    Friend WithEvents lblCurrent27 As Label
    Friend WithEvents lblCurrent26 As Label
    Friend WithEvents lblCurrent25 As Label
    Friend WithEvents lblCurrent24 As Label
    Friend WithEvents lblCurrent23 As Label
    Friend WithEvents lblCurrent22 As Label
    Friend WithEvents lblCurrent21 As Label
    Friend WithEvents lblCurrent20 As Label
    Friend WithEvents lblCurrent19 As Label
    Friend WithEvents lblCurrent18 As Label
    Friend WithEvents lblCurrent17 As Label
    Friend WithEvents lblCurrent16 As Label
    Friend WithEvents lblCurrent15 As Label
    Friend WithEvents lblCurrent14 As Label
    Friend WithEvents lblCurrent13 As Label
    Friend WithEvents lblCurrent12 As Label
    Friend WithEvents lblCurrent11 As Label
    Friend WithEvents lblCurrent10 As Label
    Friend WithEvents lblCurrent9 As Label
    Friend WithEvents lblCurrent8 As Label
    Friend WithEvents lblCurrent7 As Label
    Friend WithEvents lblCurrent6 As Label
    Friend WithEvents lblCurrent5 As Label
    Friend WithEvents lblCurrent4 As Label
    Friend WithEvents lblCurrent3 As Label
    Friend WithEvents lblCurrent2 As Label
    Friend WithEvents lblCurrent1 As Label
    Friend WithEvents lblEmergency6 As Label
    Friend WithEvents lblEmergency5 As Label
    Friend WithEvents lblEmergency4 As Label
    Friend WithEvents lblEmergency3 As Label
    Friend WithEvents lblEmergency2 As Label
    Friend WithEvents lblEmergency1 As Label

    ''' <summary>
    ''' This is Public and starts as False until some code sets it. Any code holding a reference to
    ''' the form can change it.
    ''' </summary>
    Public load_tabs As Boolean
    ''' <summary>
    ''' These start as (0,0) and False. As fields, they keep their values from one event to the next
    ''' until code overwrites them.
    ''' </summary>
    Private m_objMouseOffset As Point
    Private m_boolIsMouseDown As Boolean
End Class
