Partial Class frmRelays
    Inherits System.Windows.Forms.Form

    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Public WithEvents Shape2 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ImgListRelay As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.Panel
    Public WithEvents lblRelayDown10 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown9 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown8 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown7 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown6 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown5 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown4 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown3 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown2 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown1 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp10 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp9 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp8 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp7 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp6 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp5 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp4 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp3 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp2 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp1 As System.Windows.Forms.Label
    Friend WithEvents PB10 As System.Windows.Forms.PictureBox
    Friend WithEvents PB9 As System.Windows.Forms.PictureBox
    Friend WithEvents PB8 As System.Windows.Forms.PictureBox
    Friend WithEvents PB7 As System.Windows.Forms.PictureBox
    Friend WithEvents PB6 As System.Windows.Forms.PictureBox
    Friend WithEvents PB5 As System.Windows.Forms.PictureBox
    Friend WithEvents PB4 As System.Windows.Forms.PictureBox
    Friend WithEvents PB3 As System.Windows.Forms.PictureBox
    Friend WithEvents PB2 As System.Windows.Forms.PictureBox
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Public WithEvents _Line2_3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lblAuto2 As System.Windows.Forms.Label
    Public WithEvents lblOff2 As System.Windows.Forms.Label
    Public WithEvents lblOn2 As System.Windows.Forms.Label
    Public WithEvents lblName10 As System.Windows.Forms.Label
    Public WithEvents lblName9 As System.Windows.Forms.Label
    Public WithEvents lblName8 As System.Windows.Forms.Label
    Public WithEvents lblName7 As System.Windows.Forms.Label
    Public WithEvents lblName6 As System.Windows.Forms.Label
    Public WithEvents lblName5 As System.Windows.Forms.Label
    Public WithEvents lblName4 As System.Windows.Forms.Label
    Public WithEvents lblName3 As System.Windows.Forms.Label
    Public WithEvents lblName2 As System.Windows.Forms.Label
    Public WithEvents lblName1 As System.Windows.Forms.Label
    Public WithEvents lblAuto1 As System.Windows.Forms.Label
    Public WithEvents lblOff1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.Panel
    Public WithEvents lblRelayDown20 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown19 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown18 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown17 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown16 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown15 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown14 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown13 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown12 As System.Windows.Forms.Label
    Public WithEvents lblRelayDown11 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp20 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp19 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp18 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp17 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp16 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp15 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp14 As System.Windows.Forms.Label
    Public WithEvents lblRelayUp13 As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRelays))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.MainPanel = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.Panel
        Me.lblOn1 = New System.Windows.Forms.Label
        Me.lblOff1 = New System.Windows.Forms.Label
        Me.lblAuto1 = New System.Windows.Forms.Label
        Me.lblEmergency1 = New System.Windows.Forms.Label
        Me.lblSwitchNo1 = New System.Windows.Forms.Label
        Me.lblName1 = New System.Windows.Forms.Label
        Me.PB1 = New System.Windows.Forms.PictureBox
        Me.Light1 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown1 = New System.Windows.Forms.Label
        Me.lblRelayUp1 = New System.Windows.Forms.Label
        Me.lblCurrent1 = New System.Windows.Forms.Label
        Me.lblSwitchNo2 = New System.Windows.Forms.Label
        Me.lblName2 = New System.Windows.Forms.Label
        Me.PB2 = New System.Windows.Forms.PictureBox
        Me.Light2 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown2 = New System.Windows.Forms.Label
        Me.lblRelayUp2 = New System.Windows.Forms.Label
        Me.lblCurrent2 = New System.Windows.Forms.Label
        Me.lblSwitchNo3 = New System.Windows.Forms.Label
        Me.lblName3 = New System.Windows.Forms.Label
        Me.PB3 = New System.Windows.Forms.PictureBox
        Me.Light3 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown3 = New System.Windows.Forms.Label
        Me.lblRelayUp3 = New System.Windows.Forms.Label
        Me.lblCurrent3 = New System.Windows.Forms.Label
        Me.lblSwitchNo4 = New System.Windows.Forms.Label
        Me.lblName4 = New System.Windows.Forms.Label
        Me.PB4 = New System.Windows.Forms.PictureBox
        Me.Light4 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown4 = New System.Windows.Forms.Label
        Me.lblRelayUp4 = New System.Windows.Forms.Label
        Me.lblCurrent4 = New System.Windows.Forms.Label
        Me.lblSwitchNo5 = New System.Windows.Forms.Label
        Me.lblName5 = New System.Windows.Forms.Label
        Me.PB5 = New System.Windows.Forms.PictureBox
        Me.Light5 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown5 = New System.Windows.Forms.Label
        Me.lblRelayUp5 = New System.Windows.Forms.Label
        Me.lblCurrent5 = New System.Windows.Forms.Label
        Me.lblOn2 = New System.Windows.Forms.Label
        Me.lblOff2 = New System.Windows.Forms.Label
        Me.lblAuto2 = New System.Windows.Forms.Label
        Me.lblEmergency2 = New System.Windows.Forms.Label
        Me.lblSwitchNo6 = New System.Windows.Forms.Label
        Me.lblName6 = New System.Windows.Forms.Label
        Me.PB6 = New System.Windows.Forms.PictureBox
        Me.Light6 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown6 = New System.Windows.Forms.Label
        Me.lblRelayUp6 = New System.Windows.Forms.Label
        Me.lblCurrent6 = New System.Windows.Forms.Label
        Me.lblSwitchNo7 = New System.Windows.Forms.Label
        Me.lblName7 = New System.Windows.Forms.Label
        Me.PB7 = New System.Windows.Forms.PictureBox
        Me.Light7 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown7 = New System.Windows.Forms.Label
        Me.lblRelayUp7 = New System.Windows.Forms.Label
        Me.lblCurrent7 = New System.Windows.Forms.Label
        Me.lblSwitchNo8 = New System.Windows.Forms.Label
        Me.lblName8 = New System.Windows.Forms.Label
        Me.PB8 = New System.Windows.Forms.PictureBox
        Me.Light8 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown8 = New System.Windows.Forms.Label
        Me.lblRelayUp8 = New System.Windows.Forms.Label
        Me.lblCurrent8 = New System.Windows.Forms.Label
        Me.lblSwitchNo9 = New System.Windows.Forms.Label
        Me.lblName9 = New System.Windows.Forms.Label
        Me.PB9 = New System.Windows.Forms.PictureBox
        Me.Light9 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown9 = New System.Windows.Forms.Label
        Me.lblRelayUp9 = New System.Windows.Forms.Label
        Me.lblCurrent9 = New System.Windows.Forms.Label
        Me.lblSwitchNo10 = New System.Windows.Forms.Label
        Me.lblName10 = New System.Windows.Forms.Label
        Me.PB10 = New System.Windows.Forms.PictureBox
        Me.Light10 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown10 = New System.Windows.Forms.Label
        Me.lblRelayUp10 = New System.Windows.Forms.Label
        Me.lblCurrent10 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.Panel
        Me.lblOn3 = New System.Windows.Forms.Label
        Me.lblOff3 = New System.Windows.Forms.Label
        Me.lblAuto3 = New System.Windows.Forms.Label
        Me.lblEmergency3 = New System.Windows.Forms.Label
        Me.lblSwitchNo11 = New System.Windows.Forms.Label
        Me.lblName11 = New System.Windows.Forms.Label
        Me.PB11 = New System.Windows.Forms.PictureBox
        Me.Light11 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown11 = New System.Windows.Forms.Label
        Me.lblRelayUp11 = New System.Windows.Forms.Label
        Me.lblCurrent11 = New System.Windows.Forms.Label
        Me.lblSwitchNo12 = New System.Windows.Forms.Label
        Me.lblName12 = New System.Windows.Forms.Label
        Me.PB12 = New System.Windows.Forms.PictureBox
        Me.Light12 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown12 = New System.Windows.Forms.Label
        Me.lblRelayUp12 = New System.Windows.Forms.Label
        Me.lblCurrent12 = New System.Windows.Forms.Label
        Me.lblSwitchNo13 = New System.Windows.Forms.Label
        Me.lblName13 = New System.Windows.Forms.Label
        Me.PB13 = New System.Windows.Forms.PictureBox
        Me.Light13 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown13 = New System.Windows.Forms.Label
        Me.lblRelayUp13 = New System.Windows.Forms.Label
        Me.lblCurrent13 = New System.Windows.Forms.Label
        Me.lblSwitchNo14 = New System.Windows.Forms.Label
        Me.lblName14 = New System.Windows.Forms.Label
        Me.PB14 = New System.Windows.Forms.PictureBox
        Me.Light14 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown14 = New System.Windows.Forms.Label
        Me.lblRelayUp14 = New System.Windows.Forms.Label
        Me.lblCurrent14 = New System.Windows.Forms.Label
        Me.lblSwitchNo15 = New System.Windows.Forms.Label
        Me.lblName15 = New System.Windows.Forms.Label
        Me.PB15 = New System.Windows.Forms.PictureBox
        Me.Light15 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown15 = New System.Windows.Forms.Label
        Me.lblRelayUp15 = New System.Windows.Forms.Label
        Me.lblCurrent15 = New System.Windows.Forms.Label
        Me.lblOn4 = New System.Windows.Forms.Label
        Me.lblOff4 = New System.Windows.Forms.Label
        Me.lblAuto4 = New System.Windows.Forms.Label
        Me.lblEmergency4 = New System.Windows.Forms.Label
        Me.lblSwitchNo16 = New System.Windows.Forms.Label
        Me.lblName16 = New System.Windows.Forms.Label
        Me.PB16 = New System.Windows.Forms.PictureBox
        Me.Light16 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown16 = New System.Windows.Forms.Label
        Me.lblRelayUp16 = New System.Windows.Forms.Label
        Me.lblCurrent16 = New System.Windows.Forms.Label
        Me.lblSwitchNo17 = New System.Windows.Forms.Label
        Me.lblName17 = New System.Windows.Forms.Label
        Me.PB17 = New System.Windows.Forms.PictureBox
        Me.Light17 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown17 = New System.Windows.Forms.Label
        Me.lblRelayUp17 = New System.Windows.Forms.Label
        Me.lblCurrent17 = New System.Windows.Forms.Label
        Me.lblSwitchNo18 = New System.Windows.Forms.Label
        Me.lblName18 = New System.Windows.Forms.Label
        Me.PB18 = New System.Windows.Forms.PictureBox
        Me.Light18 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown18 = New System.Windows.Forms.Label
        Me.lblRelayUp18 = New System.Windows.Forms.Label
        Me.lblCurrent18 = New System.Windows.Forms.Label
        Me.lblSwitchNo19 = New System.Windows.Forms.Label
        Me.lblName19 = New System.Windows.Forms.Label
        Me.PB19 = New System.Windows.Forms.PictureBox
        Me.Light19 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown19 = New System.Windows.Forms.Label
        Me.lblRelayUp19 = New System.Windows.Forms.Label
        Me.lblCurrent19 = New System.Windows.Forms.Label
        Me.lblSwitchNo20 = New System.Windows.Forms.Label
        Me.lblName20 = New System.Windows.Forms.Label
        Me.PB20 = New System.Windows.Forms.PictureBox
        Me.Light20 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown20 = New System.Windows.Forms.Label
        Me.lblRelayUp20 = New System.Windows.Forms.Label
        Me.lblCurrent20 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.Panel
        Me.lblOn5 = New System.Windows.Forms.Label
        Me.lblOff5 = New System.Windows.Forms.Label
        Me.lblAuto5 = New System.Windows.Forms.Label
        Me.lblEmergency5 = New System.Windows.Forms.Label
        Me.lblSwitchNo21 = New System.Windows.Forms.Label
        Me.lblName21 = New System.Windows.Forms.Label
        Me.PB21 = New System.Windows.Forms.PictureBox
        Me.Light21 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown21 = New System.Windows.Forms.Label
        Me.lblRelayUp21 = New System.Windows.Forms.Label
        Me.lblCurrent21 = New System.Windows.Forms.Label
        Me.lblSwitchNo22 = New System.Windows.Forms.Label
        Me.lblName22 = New System.Windows.Forms.Label
        Me.PB22 = New System.Windows.Forms.PictureBox
        Me.Light22 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown22 = New System.Windows.Forms.Label
        Me.lblRelayUp22 = New System.Windows.Forms.Label
        Me.lblCurrent22 = New System.Windows.Forms.Label
        Me.lblSwitchNo23 = New System.Windows.Forms.Label
        Me.lblName23 = New System.Windows.Forms.Label
        Me.PB23 = New System.Windows.Forms.PictureBox
        Me.Light23 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown23 = New System.Windows.Forms.Label
        Me.lblRelayUp23 = New System.Windows.Forms.Label
        Me.lblCurrent23 = New System.Windows.Forms.Label
        Me.lblSwitchNo24 = New System.Windows.Forms.Label
        Me.lblName24 = New System.Windows.Forms.Label
        Me.PB24 = New System.Windows.Forms.PictureBox
        Me.Light24 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown24 = New System.Windows.Forms.Label
        Me.lblRelayUp24 = New System.Windows.Forms.Label
        Me.lblCurrent24 = New System.Windows.Forms.Label
        Me.lblSwitchNo25 = New System.Windows.Forms.Label
        Me.lblName25 = New System.Windows.Forms.Label
        Me.PB25 = New System.Windows.Forms.PictureBox
        Me.Light25 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown25 = New System.Windows.Forms.Label
        Me.lblRelayUp25 = New System.Windows.Forms.Label
        Me.lblCurrent25 = New System.Windows.Forms.Label
        Me.lblOn6 = New System.Windows.Forms.Label
        Me.lblOff6 = New System.Windows.Forms.Label
        Me.lblAuto6 = New System.Windows.Forms.Label
        Me.lblEmergency6 = New System.Windows.Forms.Label
        Me.lblSwitchNo26 = New System.Windows.Forms.Label
        Me.lblName26 = New System.Windows.Forms.Label
        Me.PB26 = New System.Windows.Forms.PictureBox
        Me.Light26 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown26 = New System.Windows.Forms.Label
        Me.lblRelayUp26 = New System.Windows.Forms.Label
        Me.lblCurrent26 = New System.Windows.Forms.Label
        Me.lblSwitchNo27 = New System.Windows.Forms.Label
        Me.lblName27 = New System.Windows.Forms.Label
        Me.PB27 = New System.Windows.Forms.PictureBox
        Me.Light27 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown27 = New System.Windows.Forms.Label
        Me.lblRelayUp27 = New System.Windows.Forms.Label
        Me.lblCurrent27 = New System.Windows.Forms.Label
        Me.lblSwitchNo28 = New System.Windows.Forms.Label
        Me.lblName28 = New System.Windows.Forms.Label
        Me.PB28 = New System.Windows.Forms.PictureBox
        Me.Light28 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown28 = New System.Windows.Forms.Label
        Me.lblRelayUp28 = New System.Windows.Forms.Label
        Me.lblCurrent28 = New System.Windows.Forms.Label
        Me.lblSwitchNo29 = New System.Windows.Forms.Label
        Me.lblName29 = New System.Windows.Forms.Label
        Me.PB29 = New System.Windows.Forms.PictureBox
        Me.Light29 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown29 = New System.Windows.Forms.Label
        Me.lblRelayUp29 = New System.Windows.Forms.Label
        Me.lblCurrent29 = New System.Windows.Forms.Label
        Me.lblSwitchNo30 = New System.Windows.Forms.Label
        Me.lblName30 = New System.Windows.Forms.Label
        Me.PB30 = New System.Windows.Forms.PictureBox
        Me.Light30 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown30 = New System.Windows.Forms.Label
        Me.lblRelayUp30 = New System.Windows.Forms.Label
        Me.lblCurrent30 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.Panel
        Me.lblOn7 = New System.Windows.Forms.Label
        Me.lblOff7 = New System.Windows.Forms.Label
        Me.lblAuto7 = New System.Windows.Forms.Label
        Me.lblEmergency7 = New System.Windows.Forms.Label
        Me.lblSwitchNo31 = New System.Windows.Forms.Label
        Me.lblName31 = New System.Windows.Forms.Label
        Me.PB31 = New System.Windows.Forms.PictureBox
        Me.Light31 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown31 = New System.Windows.Forms.Label
        Me.lblRelayUp31 = New System.Windows.Forms.Label
        Me.lblCurrent31 = New System.Windows.Forms.Label
        Me.lblSwitchNo32 = New System.Windows.Forms.Label
        Me.lblName32 = New System.Windows.Forms.Label
        Me.PB32 = New System.Windows.Forms.PictureBox
        Me.Light32 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown32 = New System.Windows.Forms.Label
        Me.lblRelayUp32 = New System.Windows.Forms.Label
        Me.lblCurrent32 = New System.Windows.Forms.Label
        Me.lblSwitchNo33 = New System.Windows.Forms.Label
        Me.lblName33 = New System.Windows.Forms.Label
        Me.PB33 = New System.Windows.Forms.PictureBox
        Me.Light33 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown33 = New System.Windows.Forms.Label
        Me.lblRelayUp33 = New System.Windows.Forms.Label
        Me.lblCurrent33 = New System.Windows.Forms.Label
        Me.lblSwitchNo34 = New System.Windows.Forms.Label
        Me.lblName34 = New System.Windows.Forms.Label
        Me.PB34 = New System.Windows.Forms.PictureBox
        Me.Light34 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown34 = New System.Windows.Forms.Label
        Me.lblRelayUp34 = New System.Windows.Forms.Label
        Me.lblCurrent34 = New System.Windows.Forms.Label
        Me.lblSwitchNo35 = New System.Windows.Forms.Label
        Me.lblName35 = New System.Windows.Forms.Label
        Me.PB35 = New System.Windows.Forms.PictureBox
        Me.Light35 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown35 = New System.Windows.Forms.Label
        Me.lblRelayUp35 = New System.Windows.Forms.Label
        Me.lblCurrent35 = New System.Windows.Forms.Label
        Me.lblOn8 = New System.Windows.Forms.Label
        Me.lblOff8 = New System.Windows.Forms.Label
        Me.lblAuto8 = New System.Windows.Forms.Label
        Me.lblEmergency8 = New System.Windows.Forms.Label
        Me.lblSwitchNo36 = New System.Windows.Forms.Label
        Me.lblName36 = New System.Windows.Forms.Label
        Me.PB36 = New System.Windows.Forms.PictureBox
        Me.Light36 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown36 = New System.Windows.Forms.Label
        Me.lblRelayUp36 = New System.Windows.Forms.Label
        Me.lblCurrent36 = New System.Windows.Forms.Label
        Me.lblSwitchNo37 = New System.Windows.Forms.Label
        Me.lblName37 = New System.Windows.Forms.Label
        Me.PB37 = New System.Windows.Forms.PictureBox
        Me.Light37 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown37 = New System.Windows.Forms.Label
        Me.lblRelayUp37 = New System.Windows.Forms.Label
        Me.lblCurrent37 = New System.Windows.Forms.Label
        Me.lblSwitchNo38 = New System.Windows.Forms.Label
        Me.lblName38 = New System.Windows.Forms.Label
        Me.PB38 = New System.Windows.Forms.PictureBox
        Me.Light38 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown38 = New System.Windows.Forms.Label
        Me.lblRelayUp38 = New System.Windows.Forms.Label
        Me.lblCurrent38 = New System.Windows.Forms.Label
        Me.lblSwitchNo39 = New System.Windows.Forms.Label
        Me.lblName39 = New System.Windows.Forms.Label
        Me.PB39 = New System.Windows.Forms.PictureBox
        Me.Light39 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown39 = New System.Windows.Forms.Label
        Me.lblRelayUp39 = New System.Windows.Forms.Label
        Me.lblCurrent39 = New System.Windows.Forms.Label
        Me.lblSwitchNo40 = New System.Windows.Forms.Label
        Me.lblName40 = New System.Windows.Forms.Label
        Me.PB40 = New System.Windows.Forms.PictureBox
        Me.Light40 = New System.Windows.Forms.PictureBox
        Me.lblRelayDown40 = New System.Windows.Forms.Label
        Me.lblRelayUp40 = New System.Windows.Forms.Label
        Me.lblCurrent40 = New System.Windows.Forms.Label
        Me.Shape2 = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.ImgListRelay = New System.Windows.Forms.ImageList(Me.components)
        Me.ImgListLight = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB31, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light31, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB36, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light36, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB37, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light37, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB40, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Light40, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1: the relays and the relay extension pages (load_tabs)
        '
        Me.TabControl1.TabPages.Add("Relays")
        Me.TabControl1.TabPages.Add("Relays Extension")
        '
        'TabControl1
        '
        Me.TabControl1.Location = New System.Drawing.Point(8, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(824, 24)
        Me.TabControl1.Visible = False
        '
        'MainPanel
        '
        Me.MainPanel.Location = New System.Drawing.Point(8, 30)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(824, 560)
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(406, 274)
        Me.GroupBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainPanel.Controls.Add(Me.GroupBox1)
        '
        'lblOn1
        '
        Me.lblOn1.Location = New System.Drawing.Point(30, 4)
        Me.lblOn1.Name = "lblOn1"
        Me.lblOn1.Size = New System.Drawing.Size(110, 18)
        Me.GroupBox1.Controls.Add(Me.lblOn1)
        '
        'lblOff1
        '
        Me.lblOff1.Location = New System.Drawing.Point(142, 4)
        Me.lblOff1.Name = "lblOff1"
        Me.lblOff1.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox1.Controls.Add(Me.lblOff1)
        '
        'lblAuto1
        '
        Me.lblAuto1.Location = New System.Drawing.Point(224, 4)
        Me.lblAuto1.Name = "lblAuto1"
        Me.lblAuto1.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox1.Controls.Add(Me.lblAuto1)
        '
        'lblEmergency1
        '
        Me.lblEmergency1.Location = New System.Drawing.Point(306, 4)
        Me.lblEmergency1.Name = "lblEmergency1"
        Me.lblEmergency1.Size = New System.Drawing.Size(90, 18)
        Me.lblEmergency1.Text = "Emergency"
        Me.lblEmergency1.ForeColor = System.Drawing.Color.Red
        Me.lblEmergency1.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblEmergency1)
        '
        'lblSwitchNo1
        '
        Me.lblSwitchNo1.Location = New System.Drawing.Point(4, 26)
        Me.lblSwitchNo1.Name = "lblSwitchNo1"
        Me.lblSwitchNo1.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo1)
        '
        'lblName1
        '
        Me.lblName1.Location = New System.Drawing.Point(30, 26)
        Me.lblName1.Name = "lblName1"
        Me.lblName1.Size = New System.Drawing.Size(120, 20)
        Me.lblName1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName1)
        '
        'PB1
        '
        Me.PB1.Location = New System.Drawing.Point(152, 26)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(20, 20)
        Me.PB1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB1)
        '
        'Light1
        '
        Me.Light1.Location = New System.Drawing.Point(176, 26)
        Me.Light1.Name = "Light1"
        Me.Light1.Size = New System.Drawing.Size(20, 20)
        Me.Light1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light1)
        '
        'lblRelayDown1
        '
        Me.lblRelayDown1.Location = New System.Drawing.Point(200, 26)
        Me.lblRelayDown1.Name = "lblRelayDown1"
        Me.lblRelayDown1.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown1)
        '
        'lblRelayUp1
        '
        Me.lblRelayUp1.Location = New System.Drawing.Point(262, 26)
        Me.lblRelayUp1.Name = "lblRelayUp1"
        Me.lblRelayUp1.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp1)
        '
        'lblCurrent1
        '
        Me.lblCurrent1.Location = New System.Drawing.Point(326, 26)
        Me.lblCurrent1.Name = "lblCurrent1"
        Me.lblCurrent1.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent1.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent1)
        '
        'lblSwitchNo2
        '
        Me.lblSwitchNo2.Location = New System.Drawing.Point(4, 48)
        Me.lblSwitchNo2.Name = "lblSwitchNo2"
        Me.lblSwitchNo2.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo2)
        '
        'lblName2
        '
        Me.lblName2.Location = New System.Drawing.Point(30, 48)
        Me.lblName2.Name = "lblName2"
        Me.lblName2.Size = New System.Drawing.Size(120, 20)
        Me.lblName2.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName2)
        '
        'PB2
        '
        Me.PB2.Location = New System.Drawing.Point(152, 48)
        Me.PB2.Name = "PB2"
        Me.PB2.Size = New System.Drawing.Size(20, 20)
        Me.PB2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB2)
        '
        'Light2
        '
        Me.Light2.Location = New System.Drawing.Point(176, 48)
        Me.Light2.Name = "Light2"
        Me.Light2.Size = New System.Drawing.Size(20, 20)
        Me.Light2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light2)
        '
        'lblRelayDown2
        '
        Me.lblRelayDown2.Location = New System.Drawing.Point(200, 48)
        Me.lblRelayDown2.Name = "lblRelayDown2"
        Me.lblRelayDown2.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown2)
        '
        'lblRelayUp2
        '
        Me.lblRelayUp2.Location = New System.Drawing.Point(262, 48)
        Me.lblRelayUp2.Name = "lblRelayUp2"
        Me.lblRelayUp2.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp2)
        '
        'lblCurrent2
        '
        Me.lblCurrent2.Location = New System.Drawing.Point(326, 48)
        Me.lblCurrent2.Name = "lblCurrent2"
        Me.lblCurrent2.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent2.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent2)
        '
        'lblSwitchNo3
        '
        Me.lblSwitchNo3.Location = New System.Drawing.Point(4, 70)
        Me.lblSwitchNo3.Name = "lblSwitchNo3"
        Me.lblSwitchNo3.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo3)
        '
        'lblName3
        '
        Me.lblName3.Location = New System.Drawing.Point(30, 70)
        Me.lblName3.Name = "lblName3"
        Me.lblName3.Size = New System.Drawing.Size(120, 20)
        Me.lblName3.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName3)
        '
        'PB3
        '
        Me.PB3.Location = New System.Drawing.Point(152, 70)
        Me.PB3.Name = "PB3"
        Me.PB3.Size = New System.Drawing.Size(20, 20)
        Me.PB3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB3)
        '
        'Light3
        '
        Me.Light3.Location = New System.Drawing.Point(176, 70)
        Me.Light3.Name = "Light3"
        Me.Light3.Size = New System.Drawing.Size(20, 20)
        Me.Light3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light3)
        '
        'lblRelayDown3
        '
        Me.lblRelayDown3.Location = New System.Drawing.Point(200, 70)
        Me.lblRelayDown3.Name = "lblRelayDown3"
        Me.lblRelayDown3.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown3)
        '
        'lblRelayUp3
        '
        Me.lblRelayUp3.Location = New System.Drawing.Point(262, 70)
        Me.lblRelayUp3.Name = "lblRelayUp3"
        Me.lblRelayUp3.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp3)
        '
        'lblCurrent3
        '
        Me.lblCurrent3.Location = New System.Drawing.Point(326, 70)
        Me.lblCurrent3.Name = "lblCurrent3"
        Me.lblCurrent3.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent3.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent3)
        '
        'lblSwitchNo4
        '
        Me.lblSwitchNo4.Location = New System.Drawing.Point(4, 92)
        Me.lblSwitchNo4.Name = "lblSwitchNo4"
        Me.lblSwitchNo4.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo4)
        '
        'lblName4
        '
        Me.lblName4.Location = New System.Drawing.Point(30, 92)
        Me.lblName4.Name = "lblName4"
        Me.lblName4.Size = New System.Drawing.Size(120, 20)
        Me.lblName4.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName4)
        '
        'PB4
        '
        Me.PB4.Location = New System.Drawing.Point(152, 92)
        Me.PB4.Name = "PB4"
        Me.PB4.Size = New System.Drawing.Size(20, 20)
        Me.PB4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB4)
        '
        'Light4
        '
        Me.Light4.Location = New System.Drawing.Point(176, 92)
        Me.Light4.Name = "Light4"
        Me.Light4.Size = New System.Drawing.Size(20, 20)
        Me.Light4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light4)
        '
        'lblRelayDown4
        '
        Me.lblRelayDown4.Location = New System.Drawing.Point(200, 92)
        Me.lblRelayDown4.Name = "lblRelayDown4"
        Me.lblRelayDown4.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown4)
        '
        'lblRelayUp4
        '
        Me.lblRelayUp4.Location = New System.Drawing.Point(262, 92)
        Me.lblRelayUp4.Name = "lblRelayUp4"
        Me.lblRelayUp4.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp4)
        '
        'lblCurrent4
        '
        Me.lblCurrent4.Location = New System.Drawing.Point(326, 92)
        Me.lblCurrent4.Name = "lblCurrent4"
        Me.lblCurrent4.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent4.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent4)
        '
        'lblSwitchNo5
        '
        Me.lblSwitchNo5.Location = New System.Drawing.Point(4, 114)
        Me.lblSwitchNo5.Name = "lblSwitchNo5"
        Me.lblSwitchNo5.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo5)
        '
        'lblName5
        '
        Me.lblName5.Location = New System.Drawing.Point(30, 114)
        Me.lblName5.Name = "lblName5"
        Me.lblName5.Size = New System.Drawing.Size(120, 20)
        Me.lblName5.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName5)
        '
        'PB5
        '
        Me.PB5.Location = New System.Drawing.Point(152, 114)
        Me.PB5.Name = "PB5"
        Me.PB5.Size = New System.Drawing.Size(20, 20)
        Me.PB5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB5)
        '
        'Light5
        '
        Me.Light5.Location = New System.Drawing.Point(176, 114)
        Me.Light5.Name = "Light5"
        Me.Light5.Size = New System.Drawing.Size(20, 20)
        Me.Light5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light5)
        '
        'lblRelayDown5
        '
        Me.lblRelayDown5.Location = New System.Drawing.Point(200, 114)
        Me.lblRelayDown5.Name = "lblRelayDown5"
        Me.lblRelayDown5.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown5)
        '
        'lblRelayUp5
        '
        Me.lblRelayUp5.Location = New System.Drawing.Point(262, 114)
        Me.lblRelayUp5.Name = "lblRelayUp5"
        Me.lblRelayUp5.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp5)
        '
        'lblCurrent5
        '
        Me.lblCurrent5.Location = New System.Drawing.Point(326, 114)
        Me.lblCurrent5.Name = "lblCurrent5"
        Me.lblCurrent5.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent5.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent5)
        '
        'lblOn2
        '
        Me.lblOn2.Location = New System.Drawing.Point(30, 140)
        Me.lblOn2.Name = "lblOn2"
        Me.lblOn2.Size = New System.Drawing.Size(110, 18)
        Me.GroupBox1.Controls.Add(Me.lblOn2)
        '
        'lblOff2
        '
        Me.lblOff2.Location = New System.Drawing.Point(142, 140)
        Me.lblOff2.Name = "lblOff2"
        Me.lblOff2.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox1.Controls.Add(Me.lblOff2)
        '
        'lblAuto2
        '
        Me.lblAuto2.Location = New System.Drawing.Point(224, 140)
        Me.lblAuto2.Name = "lblAuto2"
        Me.lblAuto2.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox1.Controls.Add(Me.lblAuto2)
        '
        'lblEmergency2
        '
        Me.lblEmergency2.Location = New System.Drawing.Point(306, 140)
        Me.lblEmergency2.Name = "lblEmergency2"
        Me.lblEmergency2.Size = New System.Drawing.Size(90, 18)
        Me.lblEmergency2.Text = "Emergency"
        Me.lblEmergency2.ForeColor = System.Drawing.Color.Red
        Me.lblEmergency2.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblEmergency2)
        '
        'lblSwitchNo6
        '
        Me.lblSwitchNo6.Location = New System.Drawing.Point(4, 162)
        Me.lblSwitchNo6.Name = "lblSwitchNo6"
        Me.lblSwitchNo6.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo6)
        '
        'lblName6
        '
        Me.lblName6.Location = New System.Drawing.Point(30, 162)
        Me.lblName6.Name = "lblName6"
        Me.lblName6.Size = New System.Drawing.Size(120, 20)
        Me.lblName6.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName6)
        '
        'PB6
        '
        Me.PB6.Location = New System.Drawing.Point(152, 162)
        Me.PB6.Name = "PB6"
        Me.PB6.Size = New System.Drawing.Size(20, 20)
        Me.PB6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB6)
        '
        'Light6
        '
        Me.Light6.Location = New System.Drawing.Point(176, 162)
        Me.Light6.Name = "Light6"
        Me.Light6.Size = New System.Drawing.Size(20, 20)
        Me.Light6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light6)
        '
        'lblRelayDown6
        '
        Me.lblRelayDown6.Location = New System.Drawing.Point(200, 162)
        Me.lblRelayDown6.Name = "lblRelayDown6"
        Me.lblRelayDown6.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown6)
        '
        'lblRelayUp6
        '
        Me.lblRelayUp6.Location = New System.Drawing.Point(262, 162)
        Me.lblRelayUp6.Name = "lblRelayUp6"
        Me.lblRelayUp6.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp6)
        '
        'lblCurrent6
        '
        Me.lblCurrent6.Location = New System.Drawing.Point(326, 162)
        Me.lblCurrent6.Name = "lblCurrent6"
        Me.lblCurrent6.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent6.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent6)
        '
        'lblSwitchNo7
        '
        Me.lblSwitchNo7.Location = New System.Drawing.Point(4, 184)
        Me.lblSwitchNo7.Name = "lblSwitchNo7"
        Me.lblSwitchNo7.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo7)
        '
        'lblName7
        '
        Me.lblName7.Location = New System.Drawing.Point(30, 184)
        Me.lblName7.Name = "lblName7"
        Me.lblName7.Size = New System.Drawing.Size(120, 20)
        Me.lblName7.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName7)
        '
        'PB7
        '
        Me.PB7.Location = New System.Drawing.Point(152, 184)
        Me.PB7.Name = "PB7"
        Me.PB7.Size = New System.Drawing.Size(20, 20)
        Me.PB7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB7)
        '
        'Light7
        '
        Me.Light7.Location = New System.Drawing.Point(176, 184)
        Me.Light7.Name = "Light7"
        Me.Light7.Size = New System.Drawing.Size(20, 20)
        Me.Light7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light7)
        '
        'lblRelayDown7
        '
        Me.lblRelayDown7.Location = New System.Drawing.Point(200, 184)
        Me.lblRelayDown7.Name = "lblRelayDown7"
        Me.lblRelayDown7.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown7)
        '
        'lblRelayUp7
        '
        Me.lblRelayUp7.Location = New System.Drawing.Point(262, 184)
        Me.lblRelayUp7.Name = "lblRelayUp7"
        Me.lblRelayUp7.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp7)
        '
        'lblCurrent7
        '
        Me.lblCurrent7.Location = New System.Drawing.Point(326, 184)
        Me.lblCurrent7.Name = "lblCurrent7"
        Me.lblCurrent7.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent7.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent7)
        '
        'lblSwitchNo8
        '
        Me.lblSwitchNo8.Location = New System.Drawing.Point(4, 206)
        Me.lblSwitchNo8.Name = "lblSwitchNo8"
        Me.lblSwitchNo8.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo8)
        '
        'lblName8
        '
        Me.lblName8.Location = New System.Drawing.Point(30, 206)
        Me.lblName8.Name = "lblName8"
        Me.lblName8.Size = New System.Drawing.Size(120, 20)
        Me.lblName8.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName8)
        '
        'PB8
        '
        Me.PB8.Location = New System.Drawing.Point(152, 206)
        Me.PB8.Name = "PB8"
        Me.PB8.Size = New System.Drawing.Size(20, 20)
        Me.PB8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB8)
        '
        'Light8
        '
        Me.Light8.Location = New System.Drawing.Point(176, 206)
        Me.Light8.Name = "Light8"
        Me.Light8.Size = New System.Drawing.Size(20, 20)
        Me.Light8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light8)
        '
        'lblRelayDown8
        '
        Me.lblRelayDown8.Location = New System.Drawing.Point(200, 206)
        Me.lblRelayDown8.Name = "lblRelayDown8"
        Me.lblRelayDown8.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown8)
        '
        'lblRelayUp8
        '
        Me.lblRelayUp8.Location = New System.Drawing.Point(262, 206)
        Me.lblRelayUp8.Name = "lblRelayUp8"
        Me.lblRelayUp8.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp8)
        '
        'lblCurrent8
        '
        Me.lblCurrent8.Location = New System.Drawing.Point(326, 206)
        Me.lblCurrent8.Name = "lblCurrent8"
        Me.lblCurrent8.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent8.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent8)
        '
        'lblSwitchNo9
        '
        Me.lblSwitchNo9.Location = New System.Drawing.Point(4, 228)
        Me.lblSwitchNo9.Name = "lblSwitchNo9"
        Me.lblSwitchNo9.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo9)
        '
        'lblName9
        '
        Me.lblName9.Location = New System.Drawing.Point(30, 228)
        Me.lblName9.Name = "lblName9"
        Me.lblName9.Size = New System.Drawing.Size(120, 20)
        Me.lblName9.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName9)
        '
        'PB9
        '
        Me.PB9.Location = New System.Drawing.Point(152, 228)
        Me.PB9.Name = "PB9"
        Me.PB9.Size = New System.Drawing.Size(20, 20)
        Me.PB9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB9)
        '
        'Light9
        '
        Me.Light9.Location = New System.Drawing.Point(176, 228)
        Me.Light9.Name = "Light9"
        Me.Light9.Size = New System.Drawing.Size(20, 20)
        Me.Light9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light9)
        '
        'lblRelayDown9
        '
        Me.lblRelayDown9.Location = New System.Drawing.Point(200, 228)
        Me.lblRelayDown9.Name = "lblRelayDown9"
        Me.lblRelayDown9.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown9)
        '
        'lblRelayUp9
        '
        Me.lblRelayUp9.Location = New System.Drawing.Point(262, 228)
        Me.lblRelayUp9.Name = "lblRelayUp9"
        Me.lblRelayUp9.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp9)
        '
        'lblCurrent9
        '
        Me.lblCurrent9.Location = New System.Drawing.Point(326, 228)
        Me.lblCurrent9.Name = "lblCurrent9"
        Me.lblCurrent9.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent9.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent9)
        '
        'lblSwitchNo10
        '
        Me.lblSwitchNo10.Location = New System.Drawing.Point(4, 250)
        Me.lblSwitchNo10.Name = "lblSwitchNo10"
        Me.lblSwitchNo10.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox1.Controls.Add(Me.lblSwitchNo10)
        '
        'lblName10
        '
        Me.lblName10.Location = New System.Drawing.Point(30, 250)
        Me.lblName10.Name = "lblName10"
        Me.lblName10.Size = New System.Drawing.Size(120, 20)
        Me.lblName10.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.lblName10)
        '
        'PB10
        '
        Me.PB10.Location = New System.Drawing.Point(152, 250)
        Me.PB10.Name = "PB10"
        Me.PB10.Size = New System.Drawing.Size(20, 20)
        Me.PB10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.PB10)
        '
        'Light10
        '
        Me.Light10.Location = New System.Drawing.Point(176, 250)
        Me.Light10.Name = "Light10"
        Me.Light10.Size = New System.Drawing.Size(20, 20)
        Me.Light10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox1.Controls.Add(Me.Light10)
        '
        'lblRelayDown10
        '
        Me.lblRelayDown10.Location = New System.Drawing.Point(200, 250)
        Me.lblRelayDown10.Name = "lblRelayDown10"
        Me.lblRelayDown10.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayDown10)
        '
        'lblRelayUp10
        '
        Me.lblRelayUp10.Location = New System.Drawing.Point(262, 250)
        Me.lblRelayUp10.Name = "lblRelayUp10"
        Me.lblRelayUp10.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox1.Controls.Add(Me.lblRelayUp10)
        '
        'lblCurrent10
        '
        Me.lblCurrent10.Location = New System.Drawing.Point(326, 250)
        Me.lblCurrent10.Name = "lblCurrent10"
        Me.lblCurrent10.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent10.Visible = False
        Me.GroupBox1.Controls.Add(Me.lblCurrent10)
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(414, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(406, 274)
        Me.GroupBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainPanel.Controls.Add(Me.GroupBox2)
        '
        'lblOn3
        '
        Me.lblOn3.Location = New System.Drawing.Point(30, 4)
        Me.lblOn3.Name = "lblOn3"
        Me.lblOn3.Size = New System.Drawing.Size(110, 18)
        Me.GroupBox2.Controls.Add(Me.lblOn3)
        '
        'lblOff3
        '
        Me.lblOff3.Location = New System.Drawing.Point(142, 4)
        Me.lblOff3.Name = "lblOff3"
        Me.lblOff3.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox2.Controls.Add(Me.lblOff3)
        '
        'lblAuto3
        '
        Me.lblAuto3.Location = New System.Drawing.Point(224, 4)
        Me.lblAuto3.Name = "lblAuto3"
        Me.lblAuto3.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox2.Controls.Add(Me.lblAuto3)
        '
        'lblEmergency3
        '
        Me.lblEmergency3.Location = New System.Drawing.Point(306, 4)
        Me.lblEmergency3.Name = "lblEmergency3"
        Me.lblEmergency3.Size = New System.Drawing.Size(90, 18)
        Me.lblEmergency3.Text = "Emergency"
        Me.lblEmergency3.ForeColor = System.Drawing.Color.Red
        Me.lblEmergency3.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblEmergency3)
        '
        'lblSwitchNo11
        '
        Me.lblSwitchNo11.Location = New System.Drawing.Point(4, 26)
        Me.lblSwitchNo11.Name = "lblSwitchNo11"
        Me.lblSwitchNo11.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo11)
        '
        'lblName11
        '
        Me.lblName11.Location = New System.Drawing.Point(30, 26)
        Me.lblName11.Name = "lblName11"
        Me.lblName11.Size = New System.Drawing.Size(120, 20)
        Me.lblName11.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName11)
        '
        'PB11
        '
        Me.PB11.Location = New System.Drawing.Point(152, 26)
        Me.PB11.Name = "PB11"
        Me.PB11.Size = New System.Drawing.Size(20, 20)
        Me.PB11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB11)
        '
        'Light11
        '
        Me.Light11.Location = New System.Drawing.Point(176, 26)
        Me.Light11.Name = "Light11"
        Me.Light11.Size = New System.Drawing.Size(20, 20)
        Me.Light11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light11)
        '
        'lblRelayDown11
        '
        Me.lblRelayDown11.Location = New System.Drawing.Point(200, 26)
        Me.lblRelayDown11.Name = "lblRelayDown11"
        Me.lblRelayDown11.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown11)
        '
        'lblRelayUp11
        '
        Me.lblRelayUp11.Location = New System.Drawing.Point(262, 26)
        Me.lblRelayUp11.Name = "lblRelayUp11"
        Me.lblRelayUp11.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp11)
        '
        'lblCurrent11
        '
        Me.lblCurrent11.Location = New System.Drawing.Point(326, 26)
        Me.lblCurrent11.Name = "lblCurrent11"
        Me.lblCurrent11.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent11.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent11)
        '
        'lblSwitchNo12
        '
        Me.lblSwitchNo12.Location = New System.Drawing.Point(4, 48)
        Me.lblSwitchNo12.Name = "lblSwitchNo12"
        Me.lblSwitchNo12.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo12)
        '
        'lblName12
        '
        Me.lblName12.Location = New System.Drawing.Point(30, 48)
        Me.lblName12.Name = "lblName12"
        Me.lblName12.Size = New System.Drawing.Size(120, 20)
        Me.lblName12.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName12)
        '
        'PB12
        '
        Me.PB12.Location = New System.Drawing.Point(152, 48)
        Me.PB12.Name = "PB12"
        Me.PB12.Size = New System.Drawing.Size(20, 20)
        Me.PB12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB12)
        '
        'Light12
        '
        Me.Light12.Location = New System.Drawing.Point(176, 48)
        Me.Light12.Name = "Light12"
        Me.Light12.Size = New System.Drawing.Size(20, 20)
        Me.Light12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light12)
        '
        'lblRelayDown12
        '
        Me.lblRelayDown12.Location = New System.Drawing.Point(200, 48)
        Me.lblRelayDown12.Name = "lblRelayDown12"
        Me.lblRelayDown12.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown12)
        '
        'lblRelayUp12
        '
        Me.lblRelayUp12.Location = New System.Drawing.Point(262, 48)
        Me.lblRelayUp12.Name = "lblRelayUp12"
        Me.lblRelayUp12.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp12)
        '
        'lblCurrent12
        '
        Me.lblCurrent12.Location = New System.Drawing.Point(326, 48)
        Me.lblCurrent12.Name = "lblCurrent12"
        Me.lblCurrent12.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent12.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent12)
        '
        'lblSwitchNo13
        '
        Me.lblSwitchNo13.Location = New System.Drawing.Point(4, 70)
        Me.lblSwitchNo13.Name = "lblSwitchNo13"
        Me.lblSwitchNo13.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo13)
        '
        'lblName13
        '
        Me.lblName13.Location = New System.Drawing.Point(30, 70)
        Me.lblName13.Name = "lblName13"
        Me.lblName13.Size = New System.Drawing.Size(120, 20)
        Me.lblName13.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName13)
        '
        'PB13
        '
        Me.PB13.Location = New System.Drawing.Point(152, 70)
        Me.PB13.Name = "PB13"
        Me.PB13.Size = New System.Drawing.Size(20, 20)
        Me.PB13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB13)
        '
        'Light13
        '
        Me.Light13.Location = New System.Drawing.Point(176, 70)
        Me.Light13.Name = "Light13"
        Me.Light13.Size = New System.Drawing.Size(20, 20)
        Me.Light13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light13)
        '
        'lblRelayDown13
        '
        Me.lblRelayDown13.Location = New System.Drawing.Point(200, 70)
        Me.lblRelayDown13.Name = "lblRelayDown13"
        Me.lblRelayDown13.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown13)
        '
        'lblRelayUp13
        '
        Me.lblRelayUp13.Location = New System.Drawing.Point(262, 70)
        Me.lblRelayUp13.Name = "lblRelayUp13"
        Me.lblRelayUp13.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp13)
        '
        'lblCurrent13
        '
        Me.lblCurrent13.Location = New System.Drawing.Point(326, 70)
        Me.lblCurrent13.Name = "lblCurrent13"
        Me.lblCurrent13.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent13.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent13)
        '
        'lblSwitchNo14
        '
        Me.lblSwitchNo14.Location = New System.Drawing.Point(4, 92)
        Me.lblSwitchNo14.Name = "lblSwitchNo14"
        Me.lblSwitchNo14.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo14)
        '
        'lblName14
        '
        Me.lblName14.Location = New System.Drawing.Point(30, 92)
        Me.lblName14.Name = "lblName14"
        Me.lblName14.Size = New System.Drawing.Size(120, 20)
        Me.lblName14.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName14)
        '
        'PB14
        '
        Me.PB14.Location = New System.Drawing.Point(152, 92)
        Me.PB14.Name = "PB14"
        Me.PB14.Size = New System.Drawing.Size(20, 20)
        Me.PB14.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB14)
        '
        'Light14
        '
        Me.Light14.Location = New System.Drawing.Point(176, 92)
        Me.Light14.Name = "Light14"
        Me.Light14.Size = New System.Drawing.Size(20, 20)
        Me.Light14.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light14)
        '
        'lblRelayDown14
        '
        Me.lblRelayDown14.Location = New System.Drawing.Point(200, 92)
        Me.lblRelayDown14.Name = "lblRelayDown14"
        Me.lblRelayDown14.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown14)
        '
        'lblRelayUp14
        '
        Me.lblRelayUp14.Location = New System.Drawing.Point(262, 92)
        Me.lblRelayUp14.Name = "lblRelayUp14"
        Me.lblRelayUp14.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp14)
        '
        'lblCurrent14
        '
        Me.lblCurrent14.Location = New System.Drawing.Point(326, 92)
        Me.lblCurrent14.Name = "lblCurrent14"
        Me.lblCurrent14.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent14.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent14)
        '
        'lblSwitchNo15
        '
        Me.lblSwitchNo15.Location = New System.Drawing.Point(4, 114)
        Me.lblSwitchNo15.Name = "lblSwitchNo15"
        Me.lblSwitchNo15.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo15)
        '
        'lblName15
        '
        Me.lblName15.Location = New System.Drawing.Point(30, 114)
        Me.lblName15.Name = "lblName15"
        Me.lblName15.Size = New System.Drawing.Size(120, 20)
        Me.lblName15.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName15)
        '
        'PB15
        '
        Me.PB15.Location = New System.Drawing.Point(152, 114)
        Me.PB15.Name = "PB15"
        Me.PB15.Size = New System.Drawing.Size(20, 20)
        Me.PB15.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB15)
        '
        'Light15
        '
        Me.Light15.Location = New System.Drawing.Point(176, 114)
        Me.Light15.Name = "Light15"
        Me.Light15.Size = New System.Drawing.Size(20, 20)
        Me.Light15.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light15)
        '
        'lblRelayDown15
        '
        Me.lblRelayDown15.Location = New System.Drawing.Point(200, 114)
        Me.lblRelayDown15.Name = "lblRelayDown15"
        Me.lblRelayDown15.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown15)
        '
        'lblRelayUp15
        '
        Me.lblRelayUp15.Location = New System.Drawing.Point(262, 114)
        Me.lblRelayUp15.Name = "lblRelayUp15"
        Me.lblRelayUp15.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp15)
        '
        'lblCurrent15
        '
        Me.lblCurrent15.Location = New System.Drawing.Point(326, 114)
        Me.lblCurrent15.Name = "lblCurrent15"
        Me.lblCurrent15.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent15.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent15)
        '
        'lblOn4
        '
        Me.lblOn4.Location = New System.Drawing.Point(30, 140)
        Me.lblOn4.Name = "lblOn4"
        Me.lblOn4.Size = New System.Drawing.Size(110, 18)
        Me.GroupBox2.Controls.Add(Me.lblOn4)
        '
        'lblOff4
        '
        Me.lblOff4.Location = New System.Drawing.Point(142, 140)
        Me.lblOff4.Name = "lblOff4"
        Me.lblOff4.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox2.Controls.Add(Me.lblOff4)
        '
        'lblAuto4
        '
        Me.lblAuto4.Location = New System.Drawing.Point(224, 140)
        Me.lblAuto4.Name = "lblAuto4"
        Me.lblAuto4.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox2.Controls.Add(Me.lblAuto4)
        '
        'lblEmergency4
        '
        Me.lblEmergency4.Location = New System.Drawing.Point(306, 140)
        Me.lblEmergency4.Name = "lblEmergency4"
        Me.lblEmergency4.Size = New System.Drawing.Size(90, 18)
        Me.lblEmergency4.Text = "Emergency"
        Me.lblEmergency4.ForeColor = System.Drawing.Color.Red
        Me.lblEmergency4.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblEmergency4)
        '
        'lblSwitchNo16
        '
        Me.lblSwitchNo16.Location = New System.Drawing.Point(4, 162)
        Me.lblSwitchNo16.Name = "lblSwitchNo16"
        Me.lblSwitchNo16.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo16)
        '
        'lblName16
        '
        Me.lblName16.Location = New System.Drawing.Point(30, 162)
        Me.lblName16.Name = "lblName16"
        Me.lblName16.Size = New System.Drawing.Size(120, 20)
        Me.lblName16.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName16)
        '
        'PB16
        '
        Me.PB16.Location = New System.Drawing.Point(152, 162)
        Me.PB16.Name = "PB16"
        Me.PB16.Size = New System.Drawing.Size(20, 20)
        Me.PB16.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB16)
        '
        'Light16
        '
        Me.Light16.Location = New System.Drawing.Point(176, 162)
        Me.Light16.Name = "Light16"
        Me.Light16.Size = New System.Drawing.Size(20, 20)
        Me.Light16.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light16)
        '
        'lblRelayDown16
        '
        Me.lblRelayDown16.Location = New System.Drawing.Point(200, 162)
        Me.lblRelayDown16.Name = "lblRelayDown16"
        Me.lblRelayDown16.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown16)
        '
        'lblRelayUp16
        '
        Me.lblRelayUp16.Location = New System.Drawing.Point(262, 162)
        Me.lblRelayUp16.Name = "lblRelayUp16"
        Me.lblRelayUp16.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp16)
        '
        'lblCurrent16
        '
        Me.lblCurrent16.Location = New System.Drawing.Point(326, 162)
        Me.lblCurrent16.Name = "lblCurrent16"
        Me.lblCurrent16.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent16.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent16)
        '
        'lblSwitchNo17
        '
        Me.lblSwitchNo17.Location = New System.Drawing.Point(4, 184)
        Me.lblSwitchNo17.Name = "lblSwitchNo17"
        Me.lblSwitchNo17.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo17)
        '
        'lblName17
        '
        Me.lblName17.Location = New System.Drawing.Point(30, 184)
        Me.lblName17.Name = "lblName17"
        Me.lblName17.Size = New System.Drawing.Size(120, 20)
        Me.lblName17.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName17)
        '
        'PB17
        '
        Me.PB17.Location = New System.Drawing.Point(152, 184)
        Me.PB17.Name = "PB17"
        Me.PB17.Size = New System.Drawing.Size(20, 20)
        Me.PB17.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB17)
        '
        'Light17
        '
        Me.Light17.Location = New System.Drawing.Point(176, 184)
        Me.Light17.Name = "Light17"
        Me.Light17.Size = New System.Drawing.Size(20, 20)
        Me.Light17.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light17)
        '
        'lblRelayDown17
        '
        Me.lblRelayDown17.Location = New System.Drawing.Point(200, 184)
        Me.lblRelayDown17.Name = "lblRelayDown17"
        Me.lblRelayDown17.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown17)
        '
        'lblRelayUp17
        '
        Me.lblRelayUp17.Location = New System.Drawing.Point(262, 184)
        Me.lblRelayUp17.Name = "lblRelayUp17"
        Me.lblRelayUp17.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp17)
        '
        'lblCurrent17
        '
        Me.lblCurrent17.Location = New System.Drawing.Point(326, 184)
        Me.lblCurrent17.Name = "lblCurrent17"
        Me.lblCurrent17.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent17.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent17)
        '
        'lblSwitchNo18
        '
        Me.lblSwitchNo18.Location = New System.Drawing.Point(4, 206)
        Me.lblSwitchNo18.Name = "lblSwitchNo18"
        Me.lblSwitchNo18.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo18)
        '
        'lblName18
        '
        Me.lblName18.Location = New System.Drawing.Point(30, 206)
        Me.lblName18.Name = "lblName18"
        Me.lblName18.Size = New System.Drawing.Size(120, 20)
        Me.lblName18.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName18)
        '
        'PB18
        '
        Me.PB18.Location = New System.Drawing.Point(152, 206)
        Me.PB18.Name = "PB18"
        Me.PB18.Size = New System.Drawing.Size(20, 20)
        Me.PB18.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB18)
        '
        'Light18
        '
        Me.Light18.Location = New System.Drawing.Point(176, 206)
        Me.Light18.Name = "Light18"
        Me.Light18.Size = New System.Drawing.Size(20, 20)
        Me.Light18.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light18)
        '
        'lblRelayDown18
        '
        Me.lblRelayDown18.Location = New System.Drawing.Point(200, 206)
        Me.lblRelayDown18.Name = "lblRelayDown18"
        Me.lblRelayDown18.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown18)
        '
        'lblRelayUp18
        '
        Me.lblRelayUp18.Location = New System.Drawing.Point(262, 206)
        Me.lblRelayUp18.Name = "lblRelayUp18"
        Me.lblRelayUp18.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp18)
        '
        'lblCurrent18
        '
        Me.lblCurrent18.Location = New System.Drawing.Point(326, 206)
        Me.lblCurrent18.Name = "lblCurrent18"
        Me.lblCurrent18.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent18.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent18)
        '
        'lblSwitchNo19
        '
        Me.lblSwitchNo19.Location = New System.Drawing.Point(4, 228)
        Me.lblSwitchNo19.Name = "lblSwitchNo19"
        Me.lblSwitchNo19.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo19)
        '
        'lblName19
        '
        Me.lblName19.Location = New System.Drawing.Point(30, 228)
        Me.lblName19.Name = "lblName19"
        Me.lblName19.Size = New System.Drawing.Size(120, 20)
        Me.lblName19.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName19)
        '
        'PB19
        '
        Me.PB19.Location = New System.Drawing.Point(152, 228)
        Me.PB19.Name = "PB19"
        Me.PB19.Size = New System.Drawing.Size(20, 20)
        Me.PB19.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB19)
        '
        'Light19
        '
        Me.Light19.Location = New System.Drawing.Point(176, 228)
        Me.Light19.Name = "Light19"
        Me.Light19.Size = New System.Drawing.Size(20, 20)
        Me.Light19.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light19)
        '
        'lblRelayDown19
        '
        Me.lblRelayDown19.Location = New System.Drawing.Point(200, 228)
        Me.lblRelayDown19.Name = "lblRelayDown19"
        Me.lblRelayDown19.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown19)
        '
        'lblRelayUp19
        '
        Me.lblRelayUp19.Location = New System.Drawing.Point(262, 228)
        Me.lblRelayUp19.Name = "lblRelayUp19"
        Me.lblRelayUp19.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp19)
        '
        'lblCurrent19
        '
        Me.lblCurrent19.Location = New System.Drawing.Point(326, 228)
        Me.lblCurrent19.Name = "lblCurrent19"
        Me.lblCurrent19.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent19.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent19)
        '
        'lblSwitchNo20
        '
        Me.lblSwitchNo20.Location = New System.Drawing.Point(4, 250)
        Me.lblSwitchNo20.Name = "lblSwitchNo20"
        Me.lblSwitchNo20.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox2.Controls.Add(Me.lblSwitchNo20)
        '
        'lblName20
        '
        Me.lblName20.Location = New System.Drawing.Point(30, 250)
        Me.lblName20.Name = "lblName20"
        Me.lblName20.Size = New System.Drawing.Size(120, 20)
        Me.lblName20.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.lblName20)
        '
        'PB20
        '
        Me.PB20.Location = New System.Drawing.Point(152, 250)
        Me.PB20.Name = "PB20"
        Me.PB20.Size = New System.Drawing.Size(20, 20)
        Me.PB20.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.PB20)
        '
        'Light20
        '
        Me.Light20.Location = New System.Drawing.Point(176, 250)
        Me.Light20.Name = "Light20"
        Me.Light20.Size = New System.Drawing.Size(20, 20)
        Me.Light20.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox2.Controls.Add(Me.Light20)
        '
        'lblRelayDown20
        '
        Me.lblRelayDown20.Location = New System.Drawing.Point(200, 250)
        Me.lblRelayDown20.Name = "lblRelayDown20"
        Me.lblRelayDown20.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayDown20)
        '
        'lblRelayUp20
        '
        Me.lblRelayUp20.Location = New System.Drawing.Point(262, 250)
        Me.lblRelayUp20.Name = "lblRelayUp20"
        Me.lblRelayUp20.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox2.Controls.Add(Me.lblRelayUp20)
        '
        'lblCurrent20
        '
        Me.lblCurrent20.Location = New System.Drawing.Point(326, 250)
        Me.lblCurrent20.Name = "lblCurrent20"
        Me.lblCurrent20.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent20.Visible = False
        Me.GroupBox2.Controls.Add(Me.lblCurrent20)
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(4, 282)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(406, 274)
        Me.GroupBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainPanel.Controls.Add(Me.GroupBox3)
        '
        'lblOn5
        '
        Me.lblOn5.Location = New System.Drawing.Point(30, 4)
        Me.lblOn5.Name = "lblOn5"
        Me.lblOn5.Size = New System.Drawing.Size(110, 18)
        Me.GroupBox3.Controls.Add(Me.lblOn5)
        '
        'lblOff5
        '
        Me.lblOff5.Location = New System.Drawing.Point(142, 4)
        Me.lblOff5.Name = "lblOff5"
        Me.lblOff5.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox3.Controls.Add(Me.lblOff5)
        '
        'lblAuto5
        '
        Me.lblAuto5.Location = New System.Drawing.Point(224, 4)
        Me.lblAuto5.Name = "lblAuto5"
        Me.lblAuto5.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox3.Controls.Add(Me.lblAuto5)
        '
        'lblEmergency5
        '
        Me.lblEmergency5.Location = New System.Drawing.Point(306, 4)
        Me.lblEmergency5.Name = "lblEmergency5"
        Me.lblEmergency5.Size = New System.Drawing.Size(90, 18)
        Me.lblEmergency5.Text = "Emergency"
        Me.lblEmergency5.ForeColor = System.Drawing.Color.Red
        Me.lblEmergency5.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblEmergency5)
        '
        'lblSwitchNo21
        '
        Me.lblSwitchNo21.Location = New System.Drawing.Point(4, 26)
        Me.lblSwitchNo21.Name = "lblSwitchNo21"
        Me.lblSwitchNo21.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo21)
        '
        'lblName21
        '
        Me.lblName21.Location = New System.Drawing.Point(30, 26)
        Me.lblName21.Name = "lblName21"
        Me.lblName21.Size = New System.Drawing.Size(120, 20)
        Me.lblName21.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName21)
        '
        'PB21
        '
        Me.PB21.Location = New System.Drawing.Point(152, 26)
        Me.PB21.Name = "PB21"
        Me.PB21.Size = New System.Drawing.Size(20, 20)
        Me.PB21.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB21)
        '
        'Light21
        '
        Me.Light21.Location = New System.Drawing.Point(176, 26)
        Me.Light21.Name = "Light21"
        Me.Light21.Size = New System.Drawing.Size(20, 20)
        Me.Light21.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light21)
        '
        'lblRelayDown21
        '
        Me.lblRelayDown21.Location = New System.Drawing.Point(200, 26)
        Me.lblRelayDown21.Name = "lblRelayDown21"
        Me.lblRelayDown21.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown21)
        '
        'lblRelayUp21
        '
        Me.lblRelayUp21.Location = New System.Drawing.Point(262, 26)
        Me.lblRelayUp21.Name = "lblRelayUp21"
        Me.lblRelayUp21.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp21)
        '
        'lblCurrent21
        '
        Me.lblCurrent21.Location = New System.Drawing.Point(326, 26)
        Me.lblCurrent21.Name = "lblCurrent21"
        Me.lblCurrent21.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent21.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent21)
        '
        'lblSwitchNo22
        '
        Me.lblSwitchNo22.Location = New System.Drawing.Point(4, 48)
        Me.lblSwitchNo22.Name = "lblSwitchNo22"
        Me.lblSwitchNo22.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo22)
        '
        'lblName22
        '
        Me.lblName22.Location = New System.Drawing.Point(30, 48)
        Me.lblName22.Name = "lblName22"
        Me.lblName22.Size = New System.Drawing.Size(120, 20)
        Me.lblName22.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName22)
        '
        'PB22
        '
        Me.PB22.Location = New System.Drawing.Point(152, 48)
        Me.PB22.Name = "PB22"
        Me.PB22.Size = New System.Drawing.Size(20, 20)
        Me.PB22.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB22)
        '
        'Light22
        '
        Me.Light22.Location = New System.Drawing.Point(176, 48)
        Me.Light22.Name = "Light22"
        Me.Light22.Size = New System.Drawing.Size(20, 20)
        Me.Light22.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light22)
        '
        'lblRelayDown22
        '
        Me.lblRelayDown22.Location = New System.Drawing.Point(200, 48)
        Me.lblRelayDown22.Name = "lblRelayDown22"
        Me.lblRelayDown22.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown22)
        '
        'lblRelayUp22
        '
        Me.lblRelayUp22.Location = New System.Drawing.Point(262, 48)
        Me.lblRelayUp22.Name = "lblRelayUp22"
        Me.lblRelayUp22.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp22)
        '
        'lblCurrent22
        '
        Me.lblCurrent22.Location = New System.Drawing.Point(326, 48)
        Me.lblCurrent22.Name = "lblCurrent22"
        Me.lblCurrent22.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent22.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent22)
        '
        'lblSwitchNo23
        '
        Me.lblSwitchNo23.Location = New System.Drawing.Point(4, 70)
        Me.lblSwitchNo23.Name = "lblSwitchNo23"
        Me.lblSwitchNo23.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo23)
        '
        'lblName23
        '
        Me.lblName23.Location = New System.Drawing.Point(30, 70)
        Me.lblName23.Name = "lblName23"
        Me.lblName23.Size = New System.Drawing.Size(120, 20)
        Me.lblName23.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName23)
        '
        'PB23
        '
        Me.PB23.Location = New System.Drawing.Point(152, 70)
        Me.PB23.Name = "PB23"
        Me.PB23.Size = New System.Drawing.Size(20, 20)
        Me.PB23.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB23)
        '
        'Light23
        '
        Me.Light23.Location = New System.Drawing.Point(176, 70)
        Me.Light23.Name = "Light23"
        Me.Light23.Size = New System.Drawing.Size(20, 20)
        Me.Light23.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light23)
        '
        'lblRelayDown23
        '
        Me.lblRelayDown23.Location = New System.Drawing.Point(200, 70)
        Me.lblRelayDown23.Name = "lblRelayDown23"
        Me.lblRelayDown23.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown23)
        '
        'lblRelayUp23
        '
        Me.lblRelayUp23.Location = New System.Drawing.Point(262, 70)
        Me.lblRelayUp23.Name = "lblRelayUp23"
        Me.lblRelayUp23.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp23)
        '
        'lblCurrent23
        '
        Me.lblCurrent23.Location = New System.Drawing.Point(326, 70)
        Me.lblCurrent23.Name = "lblCurrent23"
        Me.lblCurrent23.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent23.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent23)
        '
        'lblSwitchNo24
        '
        Me.lblSwitchNo24.Location = New System.Drawing.Point(4, 92)
        Me.lblSwitchNo24.Name = "lblSwitchNo24"
        Me.lblSwitchNo24.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo24)
        '
        'lblName24
        '
        Me.lblName24.Location = New System.Drawing.Point(30, 92)
        Me.lblName24.Name = "lblName24"
        Me.lblName24.Size = New System.Drawing.Size(120, 20)
        Me.lblName24.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName24)
        '
        'PB24
        '
        Me.PB24.Location = New System.Drawing.Point(152, 92)
        Me.PB24.Name = "PB24"
        Me.PB24.Size = New System.Drawing.Size(20, 20)
        Me.PB24.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB24)
        '
        'Light24
        '
        Me.Light24.Location = New System.Drawing.Point(176, 92)
        Me.Light24.Name = "Light24"
        Me.Light24.Size = New System.Drawing.Size(20, 20)
        Me.Light24.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light24)
        '
        'lblRelayDown24
        '
        Me.lblRelayDown24.Location = New System.Drawing.Point(200, 92)
        Me.lblRelayDown24.Name = "lblRelayDown24"
        Me.lblRelayDown24.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown24)
        '
        'lblRelayUp24
        '
        Me.lblRelayUp24.Location = New System.Drawing.Point(262, 92)
        Me.lblRelayUp24.Name = "lblRelayUp24"
        Me.lblRelayUp24.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp24)
        '
        'lblCurrent24
        '
        Me.lblCurrent24.Location = New System.Drawing.Point(326, 92)
        Me.lblCurrent24.Name = "lblCurrent24"
        Me.lblCurrent24.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent24.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent24)
        '
        'lblSwitchNo25
        '
        Me.lblSwitchNo25.Location = New System.Drawing.Point(4, 114)
        Me.lblSwitchNo25.Name = "lblSwitchNo25"
        Me.lblSwitchNo25.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo25)
        '
        'lblName25
        '
        Me.lblName25.Location = New System.Drawing.Point(30, 114)
        Me.lblName25.Name = "lblName25"
        Me.lblName25.Size = New System.Drawing.Size(120, 20)
        Me.lblName25.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName25)
        '
        'PB25
        '
        Me.PB25.Location = New System.Drawing.Point(152, 114)
        Me.PB25.Name = "PB25"
        Me.PB25.Size = New System.Drawing.Size(20, 20)
        Me.PB25.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB25)
        '
        'Light25
        '
        Me.Light25.Location = New System.Drawing.Point(176, 114)
        Me.Light25.Name = "Light25"
        Me.Light25.Size = New System.Drawing.Size(20, 20)
        Me.Light25.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light25)
        '
        'lblRelayDown25
        '
        Me.lblRelayDown25.Location = New System.Drawing.Point(200, 114)
        Me.lblRelayDown25.Name = "lblRelayDown25"
        Me.lblRelayDown25.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown25)
        '
        'lblRelayUp25
        '
        Me.lblRelayUp25.Location = New System.Drawing.Point(262, 114)
        Me.lblRelayUp25.Name = "lblRelayUp25"
        Me.lblRelayUp25.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp25)
        '
        'lblCurrent25
        '
        Me.lblCurrent25.Location = New System.Drawing.Point(326, 114)
        Me.lblCurrent25.Name = "lblCurrent25"
        Me.lblCurrent25.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent25.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent25)
        '
        'lblOn6
        '
        Me.lblOn6.Location = New System.Drawing.Point(30, 140)
        Me.lblOn6.Name = "lblOn6"
        Me.lblOn6.Size = New System.Drawing.Size(110, 18)
        Me.GroupBox3.Controls.Add(Me.lblOn6)
        '
        'lblOff6
        '
        Me.lblOff6.Location = New System.Drawing.Point(142, 140)
        Me.lblOff6.Name = "lblOff6"
        Me.lblOff6.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox3.Controls.Add(Me.lblOff6)
        '
        'lblAuto6
        '
        Me.lblAuto6.Location = New System.Drawing.Point(224, 140)
        Me.lblAuto6.Name = "lblAuto6"
        Me.lblAuto6.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox3.Controls.Add(Me.lblAuto6)
        '
        'lblEmergency6
        '
        Me.lblEmergency6.Location = New System.Drawing.Point(306, 140)
        Me.lblEmergency6.Name = "lblEmergency6"
        Me.lblEmergency6.Size = New System.Drawing.Size(90, 18)
        Me.lblEmergency6.Text = "Emergency"
        Me.lblEmergency6.ForeColor = System.Drawing.Color.Red
        Me.lblEmergency6.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblEmergency6)
        '
        'lblSwitchNo26
        '
        Me.lblSwitchNo26.Location = New System.Drawing.Point(4, 162)
        Me.lblSwitchNo26.Name = "lblSwitchNo26"
        Me.lblSwitchNo26.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo26)
        '
        'lblName26
        '
        Me.lblName26.Location = New System.Drawing.Point(30, 162)
        Me.lblName26.Name = "lblName26"
        Me.lblName26.Size = New System.Drawing.Size(120, 20)
        Me.lblName26.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName26)
        '
        'PB26
        '
        Me.PB26.Location = New System.Drawing.Point(152, 162)
        Me.PB26.Name = "PB26"
        Me.PB26.Size = New System.Drawing.Size(20, 20)
        Me.PB26.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB26)
        '
        'Light26
        '
        Me.Light26.Location = New System.Drawing.Point(176, 162)
        Me.Light26.Name = "Light26"
        Me.Light26.Size = New System.Drawing.Size(20, 20)
        Me.Light26.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light26)
        '
        'lblRelayDown26
        '
        Me.lblRelayDown26.Location = New System.Drawing.Point(200, 162)
        Me.lblRelayDown26.Name = "lblRelayDown26"
        Me.lblRelayDown26.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown26)
        '
        'lblRelayUp26
        '
        Me.lblRelayUp26.Location = New System.Drawing.Point(262, 162)
        Me.lblRelayUp26.Name = "lblRelayUp26"
        Me.lblRelayUp26.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp26)
        '
        'lblCurrent26
        '
        Me.lblCurrent26.Location = New System.Drawing.Point(326, 162)
        Me.lblCurrent26.Name = "lblCurrent26"
        Me.lblCurrent26.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent26.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent26)
        '
        'lblSwitchNo27
        '
        Me.lblSwitchNo27.Location = New System.Drawing.Point(4, 184)
        Me.lblSwitchNo27.Name = "lblSwitchNo27"
        Me.lblSwitchNo27.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo27)
        '
        'lblName27
        '
        Me.lblName27.Location = New System.Drawing.Point(30, 184)
        Me.lblName27.Name = "lblName27"
        Me.lblName27.Size = New System.Drawing.Size(120, 20)
        Me.lblName27.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName27)
        '
        'PB27
        '
        Me.PB27.Location = New System.Drawing.Point(152, 184)
        Me.PB27.Name = "PB27"
        Me.PB27.Size = New System.Drawing.Size(20, 20)
        Me.PB27.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB27)
        '
        'Light27
        '
        Me.Light27.Location = New System.Drawing.Point(176, 184)
        Me.Light27.Name = "Light27"
        Me.Light27.Size = New System.Drawing.Size(20, 20)
        Me.Light27.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light27)
        '
        'lblRelayDown27
        '
        Me.lblRelayDown27.Location = New System.Drawing.Point(200, 184)
        Me.lblRelayDown27.Name = "lblRelayDown27"
        Me.lblRelayDown27.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown27)
        '
        'lblRelayUp27
        '
        Me.lblRelayUp27.Location = New System.Drawing.Point(262, 184)
        Me.lblRelayUp27.Name = "lblRelayUp27"
        Me.lblRelayUp27.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp27)
        '
        'lblCurrent27
        '
        Me.lblCurrent27.Location = New System.Drawing.Point(326, 184)
        Me.lblCurrent27.Name = "lblCurrent27"
        Me.lblCurrent27.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent27.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent27)
        '
        'lblSwitchNo28
        '
        Me.lblSwitchNo28.Location = New System.Drawing.Point(4, 206)
        Me.lblSwitchNo28.Name = "lblSwitchNo28"
        Me.lblSwitchNo28.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo28)
        '
        'lblName28
        '
        Me.lblName28.Location = New System.Drawing.Point(30, 206)
        Me.lblName28.Name = "lblName28"
        Me.lblName28.Size = New System.Drawing.Size(120, 20)
        Me.lblName28.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName28)
        '
        'PB28
        '
        Me.PB28.Location = New System.Drawing.Point(152, 206)
        Me.PB28.Name = "PB28"
        Me.PB28.Size = New System.Drawing.Size(20, 20)
        Me.PB28.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB28)
        '
        'Light28
        '
        Me.Light28.Location = New System.Drawing.Point(176, 206)
        Me.Light28.Name = "Light28"
        Me.Light28.Size = New System.Drawing.Size(20, 20)
        Me.Light28.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light28)
        '
        'lblRelayDown28
        '
        Me.lblRelayDown28.Location = New System.Drawing.Point(200, 206)
        Me.lblRelayDown28.Name = "lblRelayDown28"
        Me.lblRelayDown28.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown28)
        '
        'lblRelayUp28
        '
        Me.lblRelayUp28.Location = New System.Drawing.Point(262, 206)
        Me.lblRelayUp28.Name = "lblRelayUp28"
        Me.lblRelayUp28.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp28)
        '
        'lblCurrent28
        '
        Me.lblCurrent28.Location = New System.Drawing.Point(326, 206)
        Me.lblCurrent28.Name = "lblCurrent28"
        Me.lblCurrent28.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent28.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent28)
        '
        'lblSwitchNo29
        '
        Me.lblSwitchNo29.Location = New System.Drawing.Point(4, 228)
        Me.lblSwitchNo29.Name = "lblSwitchNo29"
        Me.lblSwitchNo29.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo29)
        '
        'lblName29
        '
        Me.lblName29.Location = New System.Drawing.Point(30, 228)
        Me.lblName29.Name = "lblName29"
        Me.lblName29.Size = New System.Drawing.Size(120, 20)
        Me.lblName29.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName29)
        '
        'PB29
        '
        Me.PB29.Location = New System.Drawing.Point(152, 228)
        Me.PB29.Name = "PB29"
        Me.PB29.Size = New System.Drawing.Size(20, 20)
        Me.PB29.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB29)
        '
        'Light29
        '
        Me.Light29.Location = New System.Drawing.Point(176, 228)
        Me.Light29.Name = "Light29"
        Me.Light29.Size = New System.Drawing.Size(20, 20)
        Me.Light29.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light29)
        '
        'lblRelayDown29
        '
        Me.lblRelayDown29.Location = New System.Drawing.Point(200, 228)
        Me.lblRelayDown29.Name = "lblRelayDown29"
        Me.lblRelayDown29.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown29)
        '
        'lblRelayUp29
        '
        Me.lblRelayUp29.Location = New System.Drawing.Point(262, 228)
        Me.lblRelayUp29.Name = "lblRelayUp29"
        Me.lblRelayUp29.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp29)
        '
        'lblCurrent29
        '
        Me.lblCurrent29.Location = New System.Drawing.Point(326, 228)
        Me.lblCurrent29.Name = "lblCurrent29"
        Me.lblCurrent29.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent29.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent29)
        '
        'lblSwitchNo30
        '
        Me.lblSwitchNo30.Location = New System.Drawing.Point(4, 250)
        Me.lblSwitchNo30.Name = "lblSwitchNo30"
        Me.lblSwitchNo30.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox3.Controls.Add(Me.lblSwitchNo30)
        '
        'lblName30
        '
        Me.lblName30.Location = New System.Drawing.Point(30, 250)
        Me.lblName30.Name = "lblName30"
        Me.lblName30.Size = New System.Drawing.Size(120, 20)
        Me.lblName30.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.lblName30)
        '
        'PB30
        '
        Me.PB30.Location = New System.Drawing.Point(152, 250)
        Me.PB30.Name = "PB30"
        Me.PB30.Size = New System.Drawing.Size(20, 20)
        Me.PB30.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.PB30)
        '
        'Light30
        '
        Me.Light30.Location = New System.Drawing.Point(176, 250)
        Me.Light30.Name = "Light30"
        Me.Light30.Size = New System.Drawing.Size(20, 20)
        Me.Light30.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox3.Controls.Add(Me.Light30)
        '
        'lblRelayDown30
        '
        Me.lblRelayDown30.Location = New System.Drawing.Point(200, 250)
        Me.lblRelayDown30.Name = "lblRelayDown30"
        Me.lblRelayDown30.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayDown30)
        '
        'lblRelayUp30
        '
        Me.lblRelayUp30.Location = New System.Drawing.Point(262, 250)
        Me.lblRelayUp30.Name = "lblRelayUp30"
        Me.lblRelayUp30.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox3.Controls.Add(Me.lblRelayUp30)
        '
        'lblCurrent30
        '
        Me.lblCurrent30.Location = New System.Drawing.Point(326, 250)
        Me.lblCurrent30.Name = "lblCurrent30"
        Me.lblCurrent30.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent30.Visible = False
        Me.GroupBox3.Controls.Add(Me.lblCurrent30)
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(414, 282)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(406, 274)
        Me.GroupBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainPanel.Controls.Add(Me.GroupBox4)
        '
        'lblOn7
        '
        Me.lblOn7.Location = New System.Drawing.Point(30, 4)
        Me.lblOn7.Name = "lblOn7"
        Me.lblOn7.Size = New System.Drawing.Size(110, 18)
        Me.GroupBox4.Controls.Add(Me.lblOn7)
        '
        'lblOff7
        '
        Me.lblOff7.Location = New System.Drawing.Point(142, 4)
        Me.lblOff7.Name = "lblOff7"
        Me.lblOff7.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox4.Controls.Add(Me.lblOff7)
        '
        'lblAuto7
        '
        Me.lblAuto7.Location = New System.Drawing.Point(224, 4)
        Me.lblAuto7.Name = "lblAuto7"
        Me.lblAuto7.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox4.Controls.Add(Me.lblAuto7)
        '
        'lblEmergency7
        '
        Me.lblEmergency7.Location = New System.Drawing.Point(306, 4)
        Me.lblEmergency7.Name = "lblEmergency7"
        Me.lblEmergency7.Size = New System.Drawing.Size(90, 18)
        Me.lblEmergency7.Text = "Emergency"
        Me.lblEmergency7.ForeColor = System.Drawing.Color.Red
        Me.lblEmergency7.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblEmergency7)
        '
        'lblSwitchNo31
        '
        Me.lblSwitchNo31.Location = New System.Drawing.Point(4, 26)
        Me.lblSwitchNo31.Name = "lblSwitchNo31"
        Me.lblSwitchNo31.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo31)
        '
        'lblName31
        '
        Me.lblName31.Location = New System.Drawing.Point(30, 26)
        Me.lblName31.Name = "lblName31"
        Me.lblName31.Size = New System.Drawing.Size(120, 20)
        Me.lblName31.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName31)
        '
        'PB31
        '
        Me.PB31.Location = New System.Drawing.Point(152, 26)
        Me.PB31.Name = "PB31"
        Me.PB31.Size = New System.Drawing.Size(20, 20)
        Me.PB31.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB31)
        '
        'Light31
        '
        Me.Light31.Location = New System.Drawing.Point(176, 26)
        Me.Light31.Name = "Light31"
        Me.Light31.Size = New System.Drawing.Size(20, 20)
        Me.Light31.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light31)
        '
        'lblRelayDown31
        '
        Me.lblRelayDown31.Location = New System.Drawing.Point(200, 26)
        Me.lblRelayDown31.Name = "lblRelayDown31"
        Me.lblRelayDown31.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown31)
        '
        'lblRelayUp31
        '
        Me.lblRelayUp31.Location = New System.Drawing.Point(262, 26)
        Me.lblRelayUp31.Name = "lblRelayUp31"
        Me.lblRelayUp31.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp31)
        '
        'lblCurrent31
        '
        Me.lblCurrent31.Location = New System.Drawing.Point(326, 26)
        Me.lblCurrent31.Name = "lblCurrent31"
        Me.lblCurrent31.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent31.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent31)
        '
        'lblSwitchNo32
        '
        Me.lblSwitchNo32.Location = New System.Drawing.Point(4, 48)
        Me.lblSwitchNo32.Name = "lblSwitchNo32"
        Me.lblSwitchNo32.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo32)
        '
        'lblName32
        '
        Me.lblName32.Location = New System.Drawing.Point(30, 48)
        Me.lblName32.Name = "lblName32"
        Me.lblName32.Size = New System.Drawing.Size(120, 20)
        Me.lblName32.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName32)
        '
        'PB32
        '
        Me.PB32.Location = New System.Drawing.Point(152, 48)
        Me.PB32.Name = "PB32"
        Me.PB32.Size = New System.Drawing.Size(20, 20)
        Me.PB32.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB32)
        '
        'Light32
        '
        Me.Light32.Location = New System.Drawing.Point(176, 48)
        Me.Light32.Name = "Light32"
        Me.Light32.Size = New System.Drawing.Size(20, 20)
        Me.Light32.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light32)
        '
        'lblRelayDown32
        '
        Me.lblRelayDown32.Location = New System.Drawing.Point(200, 48)
        Me.lblRelayDown32.Name = "lblRelayDown32"
        Me.lblRelayDown32.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown32)
        '
        'lblRelayUp32
        '
        Me.lblRelayUp32.Location = New System.Drawing.Point(262, 48)
        Me.lblRelayUp32.Name = "lblRelayUp32"
        Me.lblRelayUp32.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp32)
        '
        'lblCurrent32
        '
        Me.lblCurrent32.Location = New System.Drawing.Point(326, 48)
        Me.lblCurrent32.Name = "lblCurrent32"
        Me.lblCurrent32.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent32.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent32)
        '
        'lblSwitchNo33
        '
        Me.lblSwitchNo33.Location = New System.Drawing.Point(4, 70)
        Me.lblSwitchNo33.Name = "lblSwitchNo33"
        Me.lblSwitchNo33.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo33)
        '
        'lblName33
        '
        Me.lblName33.Location = New System.Drawing.Point(30, 70)
        Me.lblName33.Name = "lblName33"
        Me.lblName33.Size = New System.Drawing.Size(120, 20)
        Me.lblName33.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName33)
        '
        'PB33
        '
        Me.PB33.Location = New System.Drawing.Point(152, 70)
        Me.PB33.Name = "PB33"
        Me.PB33.Size = New System.Drawing.Size(20, 20)
        Me.PB33.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB33)
        '
        'Light33
        '
        Me.Light33.Location = New System.Drawing.Point(176, 70)
        Me.Light33.Name = "Light33"
        Me.Light33.Size = New System.Drawing.Size(20, 20)
        Me.Light33.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light33)
        '
        'lblRelayDown33
        '
        Me.lblRelayDown33.Location = New System.Drawing.Point(200, 70)
        Me.lblRelayDown33.Name = "lblRelayDown33"
        Me.lblRelayDown33.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown33)
        '
        'lblRelayUp33
        '
        Me.lblRelayUp33.Location = New System.Drawing.Point(262, 70)
        Me.lblRelayUp33.Name = "lblRelayUp33"
        Me.lblRelayUp33.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp33)
        '
        'lblCurrent33
        '
        Me.lblCurrent33.Location = New System.Drawing.Point(326, 70)
        Me.lblCurrent33.Name = "lblCurrent33"
        Me.lblCurrent33.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent33.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent33)
        '
        'lblSwitchNo34
        '
        Me.lblSwitchNo34.Location = New System.Drawing.Point(4, 92)
        Me.lblSwitchNo34.Name = "lblSwitchNo34"
        Me.lblSwitchNo34.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo34)
        '
        'lblName34
        '
        Me.lblName34.Location = New System.Drawing.Point(30, 92)
        Me.lblName34.Name = "lblName34"
        Me.lblName34.Size = New System.Drawing.Size(120, 20)
        Me.lblName34.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName34)
        '
        'PB34
        '
        Me.PB34.Location = New System.Drawing.Point(152, 92)
        Me.PB34.Name = "PB34"
        Me.PB34.Size = New System.Drawing.Size(20, 20)
        Me.PB34.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB34)
        '
        'Light34
        '
        Me.Light34.Location = New System.Drawing.Point(176, 92)
        Me.Light34.Name = "Light34"
        Me.Light34.Size = New System.Drawing.Size(20, 20)
        Me.Light34.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light34)
        '
        'lblRelayDown34
        '
        Me.lblRelayDown34.Location = New System.Drawing.Point(200, 92)
        Me.lblRelayDown34.Name = "lblRelayDown34"
        Me.lblRelayDown34.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown34)
        '
        'lblRelayUp34
        '
        Me.lblRelayUp34.Location = New System.Drawing.Point(262, 92)
        Me.lblRelayUp34.Name = "lblRelayUp34"
        Me.lblRelayUp34.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp34)
        '
        'lblCurrent34
        '
        Me.lblCurrent34.Location = New System.Drawing.Point(326, 92)
        Me.lblCurrent34.Name = "lblCurrent34"
        Me.lblCurrent34.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent34.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent34)
        '
        'lblSwitchNo35
        '
        Me.lblSwitchNo35.Location = New System.Drawing.Point(4, 114)
        Me.lblSwitchNo35.Name = "lblSwitchNo35"
        Me.lblSwitchNo35.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo35)
        '
        'lblName35
        '
        Me.lblName35.Location = New System.Drawing.Point(30, 114)
        Me.lblName35.Name = "lblName35"
        Me.lblName35.Size = New System.Drawing.Size(120, 20)
        Me.lblName35.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName35)
        '
        'PB35
        '
        Me.PB35.Location = New System.Drawing.Point(152, 114)
        Me.PB35.Name = "PB35"
        Me.PB35.Size = New System.Drawing.Size(20, 20)
        Me.PB35.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB35)
        '
        'Light35
        '
        Me.Light35.Location = New System.Drawing.Point(176, 114)
        Me.Light35.Name = "Light35"
        Me.Light35.Size = New System.Drawing.Size(20, 20)
        Me.Light35.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light35)
        '
        'lblRelayDown35
        '
        Me.lblRelayDown35.Location = New System.Drawing.Point(200, 114)
        Me.lblRelayDown35.Name = "lblRelayDown35"
        Me.lblRelayDown35.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown35)
        '
        'lblRelayUp35
        '
        Me.lblRelayUp35.Location = New System.Drawing.Point(262, 114)
        Me.lblRelayUp35.Name = "lblRelayUp35"
        Me.lblRelayUp35.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp35)
        '
        'lblCurrent35
        '
        Me.lblCurrent35.Location = New System.Drawing.Point(326, 114)
        Me.lblCurrent35.Name = "lblCurrent35"
        Me.lblCurrent35.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent35.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent35)
        '
        'lblOn8
        '
        Me.lblOn8.Location = New System.Drawing.Point(30, 140)
        Me.lblOn8.Name = "lblOn8"
        Me.lblOn8.Size = New System.Drawing.Size(110, 18)
        Me.GroupBox4.Controls.Add(Me.lblOn8)
        '
        'lblOff8
        '
        Me.lblOff8.Location = New System.Drawing.Point(142, 140)
        Me.lblOff8.Name = "lblOff8"
        Me.lblOff8.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox4.Controls.Add(Me.lblOff8)
        '
        'lblAuto8
        '
        Me.lblAuto8.Location = New System.Drawing.Point(224, 140)
        Me.lblAuto8.Name = "lblAuto8"
        Me.lblAuto8.Size = New System.Drawing.Size(80, 18)
        Me.GroupBox4.Controls.Add(Me.lblAuto8)
        '
        'lblEmergency8
        '
        Me.lblEmergency8.Location = New System.Drawing.Point(306, 140)
        Me.lblEmergency8.Name = "lblEmergency8"
        Me.lblEmergency8.Size = New System.Drawing.Size(90, 18)
        Me.lblEmergency8.Text = "Emergency"
        Me.lblEmergency8.ForeColor = System.Drawing.Color.Red
        Me.lblEmergency8.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblEmergency8)
        '
        'lblSwitchNo36
        '
        Me.lblSwitchNo36.Location = New System.Drawing.Point(4, 162)
        Me.lblSwitchNo36.Name = "lblSwitchNo36"
        Me.lblSwitchNo36.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo36)
        '
        'lblName36
        '
        Me.lblName36.Location = New System.Drawing.Point(30, 162)
        Me.lblName36.Name = "lblName36"
        Me.lblName36.Size = New System.Drawing.Size(120, 20)
        Me.lblName36.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName36)
        '
        'PB36
        '
        Me.PB36.Location = New System.Drawing.Point(152, 162)
        Me.PB36.Name = "PB36"
        Me.PB36.Size = New System.Drawing.Size(20, 20)
        Me.PB36.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB36)
        '
        'Light36
        '
        Me.Light36.Location = New System.Drawing.Point(176, 162)
        Me.Light36.Name = "Light36"
        Me.Light36.Size = New System.Drawing.Size(20, 20)
        Me.Light36.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light36)
        '
        'lblRelayDown36
        '
        Me.lblRelayDown36.Location = New System.Drawing.Point(200, 162)
        Me.lblRelayDown36.Name = "lblRelayDown36"
        Me.lblRelayDown36.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown36)
        '
        'lblRelayUp36
        '
        Me.lblRelayUp36.Location = New System.Drawing.Point(262, 162)
        Me.lblRelayUp36.Name = "lblRelayUp36"
        Me.lblRelayUp36.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp36)
        '
        'lblCurrent36
        '
        Me.lblCurrent36.Location = New System.Drawing.Point(326, 162)
        Me.lblCurrent36.Name = "lblCurrent36"
        Me.lblCurrent36.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent36.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent36)
        '
        'lblSwitchNo37
        '
        Me.lblSwitchNo37.Location = New System.Drawing.Point(4, 184)
        Me.lblSwitchNo37.Name = "lblSwitchNo37"
        Me.lblSwitchNo37.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo37)
        '
        'lblName37
        '
        Me.lblName37.Location = New System.Drawing.Point(30, 184)
        Me.lblName37.Name = "lblName37"
        Me.lblName37.Size = New System.Drawing.Size(120, 20)
        Me.lblName37.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName37)
        '
        'PB37
        '
        Me.PB37.Location = New System.Drawing.Point(152, 184)
        Me.PB37.Name = "PB37"
        Me.PB37.Size = New System.Drawing.Size(20, 20)
        Me.PB37.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB37)
        '
        'Light37
        '
        Me.Light37.Location = New System.Drawing.Point(176, 184)
        Me.Light37.Name = "Light37"
        Me.Light37.Size = New System.Drawing.Size(20, 20)
        Me.Light37.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light37)
        '
        'lblRelayDown37
        '
        Me.lblRelayDown37.Location = New System.Drawing.Point(200, 184)
        Me.lblRelayDown37.Name = "lblRelayDown37"
        Me.lblRelayDown37.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown37)
        '
        'lblRelayUp37
        '
        Me.lblRelayUp37.Location = New System.Drawing.Point(262, 184)
        Me.lblRelayUp37.Name = "lblRelayUp37"
        Me.lblRelayUp37.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp37)
        '
        'lblCurrent37
        '
        Me.lblCurrent37.Location = New System.Drawing.Point(326, 184)
        Me.lblCurrent37.Name = "lblCurrent37"
        Me.lblCurrent37.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent37.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent37)
        '
        'lblSwitchNo38
        '
        Me.lblSwitchNo38.Location = New System.Drawing.Point(4, 206)
        Me.lblSwitchNo38.Name = "lblSwitchNo38"
        Me.lblSwitchNo38.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo38)
        '
        'lblName38
        '
        Me.lblName38.Location = New System.Drawing.Point(30, 206)
        Me.lblName38.Name = "lblName38"
        Me.lblName38.Size = New System.Drawing.Size(120, 20)
        Me.lblName38.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName38)
        '
        'PB38
        '
        Me.PB38.Location = New System.Drawing.Point(152, 206)
        Me.PB38.Name = "PB38"
        Me.PB38.Size = New System.Drawing.Size(20, 20)
        Me.PB38.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB38)
        '
        'Light38
        '
        Me.Light38.Location = New System.Drawing.Point(176, 206)
        Me.Light38.Name = "Light38"
        Me.Light38.Size = New System.Drawing.Size(20, 20)
        Me.Light38.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light38)
        '
        'lblRelayDown38
        '
        Me.lblRelayDown38.Location = New System.Drawing.Point(200, 206)
        Me.lblRelayDown38.Name = "lblRelayDown38"
        Me.lblRelayDown38.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown38)
        '
        'lblRelayUp38
        '
        Me.lblRelayUp38.Location = New System.Drawing.Point(262, 206)
        Me.lblRelayUp38.Name = "lblRelayUp38"
        Me.lblRelayUp38.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp38)
        '
        'lblCurrent38
        '
        Me.lblCurrent38.Location = New System.Drawing.Point(326, 206)
        Me.lblCurrent38.Name = "lblCurrent38"
        Me.lblCurrent38.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent38.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent38)
        '
        'lblSwitchNo39
        '
        Me.lblSwitchNo39.Location = New System.Drawing.Point(4, 228)
        Me.lblSwitchNo39.Name = "lblSwitchNo39"
        Me.lblSwitchNo39.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo39)
        '
        'lblName39
        '
        Me.lblName39.Location = New System.Drawing.Point(30, 228)
        Me.lblName39.Name = "lblName39"
        Me.lblName39.Size = New System.Drawing.Size(120, 20)
        Me.lblName39.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName39)
        '
        'PB39
        '
        Me.PB39.Location = New System.Drawing.Point(152, 228)
        Me.PB39.Name = "PB39"
        Me.PB39.Size = New System.Drawing.Size(20, 20)
        Me.PB39.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB39)
        '
        'Light39
        '
        Me.Light39.Location = New System.Drawing.Point(176, 228)
        Me.Light39.Name = "Light39"
        Me.Light39.Size = New System.Drawing.Size(20, 20)
        Me.Light39.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light39)
        '
        'lblRelayDown39
        '
        Me.lblRelayDown39.Location = New System.Drawing.Point(200, 228)
        Me.lblRelayDown39.Name = "lblRelayDown39"
        Me.lblRelayDown39.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown39)
        '
        'lblRelayUp39
        '
        Me.lblRelayUp39.Location = New System.Drawing.Point(262, 228)
        Me.lblRelayUp39.Name = "lblRelayUp39"
        Me.lblRelayUp39.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp39)
        '
        'lblCurrent39
        '
        Me.lblCurrent39.Location = New System.Drawing.Point(326, 228)
        Me.lblCurrent39.Name = "lblCurrent39"
        Me.lblCurrent39.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent39.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent39)
        '
        'lblSwitchNo40
        '
        Me.lblSwitchNo40.Location = New System.Drawing.Point(4, 250)
        Me.lblSwitchNo40.Name = "lblSwitchNo40"
        Me.lblSwitchNo40.Size = New System.Drawing.Size(24, 20)
        Me.GroupBox4.Controls.Add(Me.lblSwitchNo40)
        '
        'lblName40
        '
        Me.lblName40.Location = New System.Drawing.Point(30, 250)
        Me.lblName40.Name = "lblName40"
        Me.lblName40.Size = New System.Drawing.Size(120, 20)
        Me.lblName40.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.lblName40)
        '
        'PB40
        '
        Me.PB40.Location = New System.Drawing.Point(152, 250)
        Me.PB40.Name = "PB40"
        Me.PB40.Size = New System.Drawing.Size(20, 20)
        Me.PB40.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.PB40)
        '
        'Light40
        '
        Me.Light40.Location = New System.Drawing.Point(176, 250)
        Me.Light40.Name = "Light40"
        Me.Light40.Size = New System.Drawing.Size(20, 20)
        Me.Light40.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.GroupBox4.Controls.Add(Me.Light40)
        '
        'lblRelayDown40
        '
        Me.lblRelayDown40.Location = New System.Drawing.Point(200, 250)
        Me.lblRelayDown40.Name = "lblRelayDown40"
        Me.lblRelayDown40.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayDown40)
        '
        'lblRelayUp40
        '
        Me.lblRelayUp40.Location = New System.Drawing.Point(262, 250)
        Me.lblRelayUp40.Name = "lblRelayUp40"
        Me.lblRelayUp40.Size = New System.Drawing.Size(60, 20)
        Me.GroupBox4.Controls.Add(Me.lblRelayUp40)
        '
        'lblCurrent40
        '
        Me.lblCurrent40.Location = New System.Drawing.Point(326, 250)
        Me.lblCurrent40.Name = "lblCurrent40"
        Me.lblCurrent40.Size = New System.Drawing.Size(70, 20)
        Me.lblCurrent40.Visible = False
        Me.GroupBox4.Controls.Add(Me.lblCurrent40)
        '
        'Shape2
        '
        Me.Shape2.Location = New System.Drawing.Point(8, 594)
        Me.Shape2.Name = "Shape2"
        Me.Shape2.Size = New System.Drawing.Size(824, 2)
        Me.Shape2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(757, 602)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'ImgListRelay
        '
        Me.ImgListRelay.ImageStream = CType(resources.GetObject("ImgListRelay.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListRelay.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListRelay.Images.SetKeyName(0, "ImgListRelay0.png")
        Me.ImgListRelay.Images.SetKeyName(1, "ImgListRelay1.png")
        Me.ImgListRelay.Images.SetKeyName(2, "ImgListRelay2.png")
        '
        'ImgListLight
        '
        Me.ImgListLight.ImageStream = CType(resources.GetObject("ImgListLight.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListLight.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListLight.Images.SetKeyName(0, "ImgListLight0.png")
        Me.ImgListLight.Images.SetKeyName(1, "ImgListLight1.png")
        '
        'frmRelays
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(840, 636)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Shape2)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmRelays"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB31, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light31, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB36, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light36, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB37, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light37, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB40, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Light40, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.MainPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
