<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.spltWindow = New System.Windows.Forms.SplitContainer
        Me.lvDevice = New System.Windows.Forms.ListView
        Me.colDev = New System.Windows.Forms.ColumnHeader
        Me.colAddress = New System.Windows.Forms.ColumnHeader
        Me.mnuItemDevice = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDevAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDevDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGetDevInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDevice = New System.Windows.Forms.ToolStripMenuItem
        Me.lblDeveice = New System.Windows.Forms.Label
        Me.lvLogoInfo = New System.Windows.Forms.ListView
        Me.colID = New System.Windows.Forms.ColumnHeader
        Me.colTitle = New System.Windows.Forms.ColumnHeader
        Me.colPosX = New System.Windows.Forms.ColumnHeader
        Me.colPosY = New System.Windows.Forms.ColumnHeader
        Me.colKeyLevel = New System.Windows.Forms.ColumnHeader
        Me.colLogoFormat = New System.Windows.Forms.ColumnHeader
        Me.colLogoMode = New System.Windows.Forms.ColumnHeader
        Me.mnuItemLogo = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuLogoAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogoEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogoDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogoClear = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogoSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuLogoCtrl = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogo = New System.Windows.Forms.ToolStripMenuItem
        Me.lblLogoInfo = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuSetting = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPortSetting = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBKColor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.stsInfo = New System.Windows.Forms.StatusStrip
        Me.lblFreeSpace = New System.Windows.Forms.ToolStripStatusLabel
        Me.prgFreeSpace = New System.Windows.Forms.ToolStripProgressBar
        Me.lblConnect = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblBlank = New System.Windows.Forms.ToolStripStatusLabel
        Me.bgwGetLogoInfo = New System.ComponentModel.BackgroundWorker
        Me.LgCtrl = New FenveLia.Products.ZENNETIX.Controls.LGCtrl(Me.components)
        Me.timNetCheck = New System.Windows.Forms.Timer(Me.components)
        Me.spltWindow.Panel1.SuspendLayout()
        Me.spltWindow.Panel2.SuspendLayout()
        Me.spltWindow.SuspendLayout()
        Me.mnuItemDevice.SuspendLayout()
        Me.mnuItemLogo.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.stsInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'spltWindow
        '
        resources.ApplyResources(Me.spltWindow, "spltWindow")
        Me.spltWindow.Name = "spltWindow"
        '
        'spltWindow.Panel1
        '
        Me.spltWindow.Panel1.Controls.Add(Me.lvDevice)
        Me.spltWindow.Panel1.Controls.Add(Me.lblDeveice)
        '
        'spltWindow.Panel2
        '
        Me.spltWindow.Panel2.Controls.Add(Me.lvLogoInfo)
        Me.spltWindow.Panel2.Controls.Add(Me.lblLogoInfo)
        '
        'lvDevice
        '
        resources.ApplyResources(Me.lvDevice, "lvDevice")
        Me.lvDevice.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDev, Me.colAddress})
        Me.lvDevice.ContextMenuStrip = Me.mnuItemDevice
        Me.lvDevice.FullRowSelect = True
        Me.lvDevice.GridLines = True
        Me.lvDevice.HideSelection = False
        Me.lvDevice.MultiSelect = False
        Me.lvDevice.Name = "lvDevice"
        Me.lvDevice.UseCompatibleStateImageBehavior = False
        Me.lvDevice.View = System.Windows.Forms.View.Details
        '
        'colDev
        '
        resources.ApplyResources(Me.colDev, "colDev")
        '
        'colAddress
        '
        resources.ApplyResources(Me.colAddress, "colAddress")
        '
        'mnuItemDevice
        '
        Me.mnuItemDevice.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDevAdd, Me.mnuDevDel, Me.mnuGetDevInfo})
        Me.mnuItemDevice.Name = "mnuItemClient"
        resources.ApplyResources(Me.mnuItemDevice, "mnuItemDevice")
        '
        'mnuDevAdd
        '
        Me.mnuDevAdd.Name = "mnuDevAdd"
        resources.ApplyResources(Me.mnuDevAdd, "mnuDevAdd")
        '
        'mnuDevDel
        '
        Me.mnuDevDel.Name = "mnuDevDel"
        resources.ApplyResources(Me.mnuDevDel, "mnuDevDel")
        '
        'mnuGetDevInfo
        '
        Me.mnuGetDevInfo.Name = "mnuGetDevInfo"
        resources.ApplyResources(Me.mnuGetDevInfo, "mnuGetDevInfo")
        '
        'mnuDevice
        '
        Me.mnuDevice.DropDown = Me.mnuItemDevice
        Me.mnuDevice.Name = "mnuDevice"
        resources.ApplyResources(Me.mnuDevice, "mnuDevice")
        '
        'lblDeveice
        '
        resources.ApplyResources(Me.lblDeveice, "lblDeveice")
        Me.lblDeveice.Name = "lblDeveice"
        '
        'lvLogoInfo
        '
        resources.ApplyResources(Me.lvLogoInfo, "lvLogoInfo")
        Me.lvLogoInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colID, Me.colTitle, Me.colPosX, Me.colPosY, Me.colKeyLevel, Me.colLogoFormat, Me.colLogoMode})
        Me.lvLogoInfo.ContextMenuStrip = Me.mnuItemLogo
        Me.lvLogoInfo.FullRowSelect = True
        Me.lvLogoInfo.GridLines = True
        Me.lvLogoInfo.HideSelection = False
        Me.lvLogoInfo.MultiSelect = False
        Me.lvLogoInfo.Name = "lvLogoInfo"
        Me.lvLogoInfo.UseCompatibleStateImageBehavior = False
        Me.lvLogoInfo.View = System.Windows.Forms.View.Details
        '
        'colID
        '
        resources.ApplyResources(Me.colID, "colID")
        '
        'colTitle
        '
        resources.ApplyResources(Me.colTitle, "colTitle")
        '
        'colPosX
        '
        resources.ApplyResources(Me.colPosX, "colPosX")
        '
        'colPosY
        '
        resources.ApplyResources(Me.colPosY, "colPosY")
        '
        'colKeyLevel
        '
        resources.ApplyResources(Me.colKeyLevel, "colKeyLevel")
        '
        'colLogoFormat
        '
        resources.ApplyResources(Me.colLogoFormat, "colLogoFormat")
        '
        'colLogoMode
        '
        resources.ApplyResources(Me.colLogoMode, "colLogoMode")
        '
        'mnuItemLogo
        '
        Me.mnuItemLogo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLogoAdd, Me.mnuLogoEdit, Me.mnuLogoDel, Me.mnuLogoClear, Me.mnuLogoSep1, Me.mnuLogoCtrl})
        Me.mnuItemLogo.Name = "mnuItemLogo"
        Me.mnuItemLogo.ShowImageMargin = False
        resources.ApplyResources(Me.mnuItemLogo, "mnuItemLogo")
        '
        'mnuLogoAdd
        '
        Me.mnuLogoAdd.Name = "mnuLogoAdd"
        resources.ApplyResources(Me.mnuLogoAdd, "mnuLogoAdd")
        '
        'mnuLogoEdit
        '
        Me.mnuLogoEdit.Name = "mnuLogoEdit"
        resources.ApplyResources(Me.mnuLogoEdit, "mnuLogoEdit")
        '
        'mnuLogoDel
        '
        Me.mnuLogoDel.Name = "mnuLogoDel"
        resources.ApplyResources(Me.mnuLogoDel, "mnuLogoDel")
        '
        'mnuLogoClear
        '
        Me.mnuLogoClear.Name = "mnuLogoClear"
        resources.ApplyResources(Me.mnuLogoClear, "mnuLogoClear")
        '
        'mnuLogoSep1
        '
        Me.mnuLogoSep1.Name = "mnuLogoSep1"
        resources.ApplyResources(Me.mnuLogoSep1, "mnuLogoSep1")
        '
        'mnuLogoCtrl
        '
        Me.mnuLogoCtrl.Name = "mnuLogoCtrl"
        resources.ApplyResources(Me.mnuLogoCtrl, "mnuLogoCtrl")
        '
        'mnuLogo
        '
        Me.mnuLogo.DropDown = Me.mnuItemLogo
        Me.mnuLogo.Name = "mnuLogo"
        resources.ApplyResources(Me.mnuLogo, "mnuLogo")
        '
        'lblLogoInfo
        '
        resources.ApplyResources(Me.lblLogoInfo, "lblLogoInfo")
        Me.lblLogoInfo.Name = "lblLogoInfo"
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDevice, Me.mnuLogo, Me.mnuSetting, Me.mnuAbout})
        resources.ApplyResources(Me.mnuMain, "mnuMain")
        Me.mnuMain.Name = "mnuMain"
        '
        'mnuSetting
        '
        Me.mnuSetting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPortSetting, Me.mnuBKColor})
        Me.mnuSetting.Name = "mnuSetting"
        resources.ApplyResources(Me.mnuSetting, "mnuSetting")
        '
        'mnuPortSetting
        '
        Me.mnuPortSetting.Name = "mnuPortSetting"
        resources.ApplyResources(Me.mnuPortSetting, "mnuPortSetting")
        '
        'mnuBKColor
        '
        Me.mnuBKColor.Name = "mnuBKColor"
        resources.ApplyResources(Me.mnuBKColor, "mnuBKColor")
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        resources.ApplyResources(Me.mnuAbout, "mnuAbout")
        '
        'stsInfo
        '
        Me.stsInfo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblFreeSpace, Me.prgFreeSpace, Me.lblConnect, Me.lblBlank})
        resources.ApplyResources(Me.stsInfo, "stsInfo")
        Me.stsInfo.Name = "stsInfo"
        '
        'lblFreeSpace
        '
        Me.lblFreeSpace.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblFreeSpace.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lblFreeSpace.Name = "lblFreeSpace"
        resources.ApplyResources(Me.lblFreeSpace, "lblFreeSpace")
        '
        'prgFreeSpace
        '
        Me.prgFreeSpace.Name = "prgFreeSpace"
        resources.ApplyResources(Me.prgFreeSpace, "prgFreeSpace")
        Me.prgFreeSpace.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'lblConnect
        '
        Me.lblConnect.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblConnect.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lblConnect.Name = "lblConnect"
        resources.ApplyResources(Me.lblConnect, "lblConnect")
        '
        'lblBlank
        '
        Me.lblBlank.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblBlank.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lblBlank.Name = "lblBlank"
        resources.ApplyResources(Me.lblBlank, "lblBlank")
        Me.lblBlank.Spring = True
        '
        'bgwGetLogoInfo
        '
        Me.bgwGetLogoInfo.WorkerReportsProgress = True
        Me.bgwGetLogoInfo.WorkerSupportsCancellation = True
        '
        'timNetCheck
        '
        Me.timNetCheck.Enabled = True
        Me.timNetCheck.Interval = Global.CYVETRO.My.MySettings.Default.NetCheckInterval
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spltWindow)
        Me.Controls.Add(Me.mnuMain)
        Me.Controls.Add(Me.stsInfo)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "MainForm"
        Me.spltWindow.Panel1.ResumeLayout(False)
        Me.spltWindow.Panel2.ResumeLayout(False)
        Me.spltWindow.Panel2.PerformLayout()
        Me.spltWindow.ResumeLayout(False)
        Me.mnuItemDevice.ResumeLayout(False)
        Me.mnuItemLogo.ResumeLayout(False)
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.stsInfo.ResumeLayout(False)
        Me.stsInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents mnuItemDevice As System.Windows.Forms.ContextMenuStrip
    Private WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Private WithEvents mnuItemLogo As System.Windows.Forms.ContextMenuStrip
    Private WithEvents stsInfo As System.Windows.Forms.StatusStrip
    Private WithEvents mnuDevice As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuLogo As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents spltWindow As System.Windows.Forms.SplitContainer
    Private WithEvents lvDevice As System.Windows.Forms.ListView
    Private WithEvents lblDeveice As System.Windows.Forms.Label
    Private WithEvents lvLogoInfo As System.Windows.Forms.ListView
    Private WithEvents lblLogoInfo As System.Windows.Forms.Label
    Private WithEvents colID As System.Windows.Forms.ColumnHeader
    Private WithEvents colTitle As System.Windows.Forms.ColumnHeader
    Private WithEvents lblFreeSpace As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents lblBlank As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents mnuDevAdd As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuDevDel As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuLogoAdd As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuLogoEdit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuLogoDel As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents prgFreeSpace As System.Windows.Forms.ToolStripProgressBar
    Private WithEvents mnuSetting As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents colDev As System.Windows.Forms.ColumnHeader
    Private WithEvents colAddress As System.Windows.Forms.ColumnHeader
    Private WithEvents colPosX As System.Windows.Forms.ColumnHeader
    Private WithEvents colPosY As System.Windows.Forms.ColumnHeader
    Private WithEvents colKeyLevel As System.Windows.Forms.ColumnHeader
    Private WithEvents mnuLogoSep1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuLogoCtrl As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuGetDevInfo As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents bgwGetLogoInfo As System.ComponentModel.BackgroundWorker
    Private WithEvents colLogoFormat As System.Windows.Forms.ColumnHeader
    Private WithEvents colLogoMode As System.Windows.Forms.ColumnHeader
    Private WithEvents mnuLogoClear As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents LgCtrl As FenveLia.Products.ZENNETIX.Controls.LGCtrl
    Friend WithEvents lblConnect As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents timNetCheck As System.Windows.Forms.Timer
    Friend WithEvents mnuPortSetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBKColor As System.Windows.Forms.ToolStripMenuItem

End Class
