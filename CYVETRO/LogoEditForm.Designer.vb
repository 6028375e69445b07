<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogoEditForm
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogoEditForm))
    Me.lblPosition = New System.Windows.Forms.Label()
    Me.lblPosX = New System.Windows.Forms.Label()
    Me.nudPosX = New System.Windows.Forms.NumericUpDown()
    Me.lblPosY = New System.Windows.Forms.Label()
    Me.nudPosY = New System.Windows.Forms.NumericUpDown()
    Me.cmbIndex = New System.Windows.Forms.ComboBox()
    Me.lblIndex = New System.Windows.Forms.Label()
    Me.lblFormat = New System.Windows.Forms.Label()
    Me.cmbFormat = New System.Windows.Forms.ComboBox()
    Me.lblSize = New System.Windows.Forms.Label()
    Me.cmbSize = New System.Windows.Forms.ComboBox()
    Me.lblTitle = New System.Windows.Forms.Label()
    Me.cmbKeyMode = New System.Windows.Forms.ComboBox()
    Me.lblKeyMode = New System.Windows.Forms.Label()
    Me.lblPicture = New System.Windows.Forms.Label()
    Me.btnPicture = New System.Windows.Forms.Button()
    Me.lblLoadFile = New System.Windows.Forms.Label()
    Me.btnLoadFill = New System.Windows.Forms.Button()
    Me.btnLoadKey = New System.Windows.Forms.Button()
    Me.lblSaveFile = New System.Windows.Forms.Label()
    Me.btnSaveFill = New System.Windows.Forms.Button()
    Me.btnSaveKey = New System.Windows.Forms.Button()
    Me.chkCorrSD = New System.Windows.Forms.CheckBox()
    Me.tblKeyLebel = New System.Windows.Forms.TableLayoutPanel()
    Me.lblKeyLebel = New System.Windows.Forms.Label()
    Me.trkKeyLevel = New System.Windows.Forms.TrackBar()
    Me.nudKeyLevel = New System.Windows.Forms.NumericUpDown()
    Me.lblFull = New System.Windows.Forms.Label()
    Me.lblNoMix = New System.Windows.Forms.Label()
    Me.lblPercent = New System.Windows.Forms.Label()
    Me.grpPreview = New System.Windows.Forms.GroupBox()
    Me.rbMix = New System.Windows.Forms.RadioButton()
    Me.rbKey = New System.Windows.Forms.RadioButton()
    Me.rbFill = New System.Windows.Forms.RadioButton()
    Me.pnlPreview = New System.Windows.Forms.Panel()
    Me.picPreview = New System.Windows.Forms.PictureBox()
    Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
    Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
    Me.tblLayout = New System.Windows.Forms.TableLayoutPanel()
    Me.tblParam = New System.Windows.Forms.TableLayoutPanel()
    Me.tblSaveFile = New System.Windows.Forms.TableLayoutPanel()
    Me.tblLoadFile = New System.Windows.Forms.TableLayoutPanel()
    Me.tblPosition = New System.Windows.Forms.TableLayoutPanel()
    Me.tblPreview = New System.Windows.Forms.TableLayoutPanel()
    Me.txtTitle = New CYVETRO.lgTextBox()
    CType(Me.nudPosX, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudPosY, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.tblKeyLebel.SuspendLayout()
    CType(Me.trkKeyLevel, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.nudKeyLevel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpPreview.SuspendLayout()
    Me.pnlPreview.SuspendLayout()
    CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.tblLayout.SuspendLayout()
    Me.tblParam.SuspendLayout()
    Me.tblSaveFile.SuspendLayout()
    Me.tblLoadFile.SuspendLayout()
    Me.tblPosition.SuspendLayout()
    Me.tblPreview.SuspendLayout()
    Me.SuspendLayout()
    '
    'lblPosition
    '
    resources.ApplyResources(Me.lblPosition, "lblPosition")
    Me.lblPosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblPosition.Name = "lblPosition"
    '
    'lblPosX
    '
    resources.ApplyResources(Me.lblPosX, "lblPosX")
    Me.lblPosX.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblPosX.Name = "lblPosX"
    '
    'nudPosX
    '
    resources.ApplyResources(Me.nudPosX, "nudPosX")
    Me.nudPosX.Increment = New Decimal(New Integer() {2, 0, 0, 0})
    Me.nudPosX.Name = "nudPosX"
    '
    'lblPosY
    '
    resources.ApplyResources(Me.lblPosY, "lblPosY")
    Me.lblPosY.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblPosY.Name = "lblPosY"
    '
    'nudPosY
    '
    resources.ApplyResources(Me.nudPosY, "nudPosY")
    Me.nudPosY.Name = "nudPosY"
    '
    'cmbIndex
    '
    Me.cmbIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    resources.ApplyResources(Me.cmbIndex, "cmbIndex")
    Me.cmbIndex.FormattingEnabled = True
    Me.cmbIndex.Name = "cmbIndex"
    Me.cmbIndex.Sorted = True
    '
    'lblIndex
    '
    resources.ApplyResources(Me.lblIndex, "lblIndex")
    Me.lblIndex.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblIndex.Name = "lblIndex"
    '
    'lblFormat
    '
    resources.ApplyResources(Me.lblFormat, "lblFormat")
    Me.lblFormat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblFormat.Name = "lblFormat"
    '
    'cmbFormat
    '
    Me.cmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbFormat.FormattingEnabled = True
    Me.cmbFormat.Items.AddRange(New Object() {resources.GetString("cmbFormat.Items"), resources.GetString("cmbFormat.Items1"), resources.GetString("cmbFormat.Items2"), resources.GetString("cmbFormat.Items3")})
    resources.ApplyResources(Me.cmbFormat, "cmbFormat")
    Me.cmbFormat.Name = "cmbFormat"
    '
    'lblSize
    '
    resources.ApplyResources(Me.lblSize, "lblSize")
    Me.lblSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblSize.Name = "lblSize"
    '
    'cmbSize
    '
    Me.cmbSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbSize.FormattingEnabled = True
    Me.cmbSize.Items.AddRange(New Object() {resources.GetString("cmbSize.Items"), resources.GetString("cmbSize.Items1"), resources.GetString("cmbSize.Items2"), resources.GetString("cmbSize.Items3")})
    resources.ApplyResources(Me.cmbSize, "cmbSize")
    Me.cmbSize.Name = "cmbSize"
    '
    'lblTitle
    '
    Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.tblParam.SetColumnSpan(Me.lblTitle, 2)
    resources.ApplyResources(Me.lblTitle, "lblTitle")
    Me.lblTitle.Name = "lblTitle"
    '
    'cmbKeyMode
    '
    Me.cmbKeyMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbKeyMode.FormattingEnabled = True
    Me.cmbKeyMode.Items.AddRange(New Object() {resources.GetString("cmbKeyMode.Items"), resources.GetString("cmbKeyMode.Items1"), resources.GetString("cmbKeyMode.Items2")})
    resources.ApplyResources(Me.cmbKeyMode, "cmbKeyMode")
    Me.cmbKeyMode.Name = "cmbKeyMode"
    '
    'lblKeyMode
    '
    resources.ApplyResources(Me.lblKeyMode, "lblKeyMode")
    Me.lblKeyMode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblKeyMode.Name = "lblKeyMode"
    '
    'lblPicture
    '
    resources.ApplyResources(Me.lblPicture, "lblPicture")
    Me.lblPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblPicture.Name = "lblPicture"
    '
    'btnPicture
    '
    Me.btnPicture.DialogResult = System.Windows.Forms.DialogResult.OK
    resources.ApplyResources(Me.btnPicture, "btnPicture")
    Me.btnPicture.Name = "btnPicture"
    Me.tblParam.SetRowSpan(Me.btnPicture, 2)
    Me.btnPicture.UseVisualStyleBackColor = True
    '
    'lblLoadFile
    '
    resources.ApplyResources(Me.lblLoadFile, "lblLoadFile")
    Me.lblLoadFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.tblParam.SetColumnSpan(Me.lblLoadFile, 2)
    Me.lblLoadFile.Name = "lblLoadFile"
    '
    'btnLoadFill
    '
    resources.ApplyResources(Me.btnLoadFill, "btnLoadFill")
    Me.btnLoadFill.Name = "btnLoadFill"
    Me.btnLoadFill.UseVisualStyleBackColor = True
    '
    'btnLoadKey
    '
    resources.ApplyResources(Me.btnLoadKey, "btnLoadKey")
    Me.btnLoadKey.Name = "btnLoadKey"
    Me.btnLoadKey.UseVisualStyleBackColor = True
    '
    'lblSaveFile
    '
    resources.ApplyResources(Me.lblSaveFile, "lblSaveFile")
    Me.lblSaveFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblSaveFile.Name = "lblSaveFile"
    '
    'btnSaveFill
    '
    resources.ApplyResources(Me.btnSaveFill, "btnSaveFill")
    Me.btnSaveFill.Name = "btnSaveFill"
    Me.btnSaveFill.UseVisualStyleBackColor = True
    '
    'btnSaveKey
    '
    resources.ApplyResources(Me.btnSaveKey, "btnSaveKey")
    Me.btnSaveKey.Name = "btnSaveKey"
    Me.btnSaveKey.UseVisualStyleBackColor = True
    '
    'chkCorrSD
    '
    resources.ApplyResources(Me.chkCorrSD, "chkCorrSD")
    Me.tblParam.SetColumnSpan(Me.chkCorrSD, 2)
    Me.chkCorrSD.Name = "chkCorrSD"
    Me.chkCorrSD.UseVisualStyleBackColor = True
    '
    'tblKeyLebel
    '
    resources.ApplyResources(Me.tblKeyLebel, "tblKeyLebel")
    Me.tblKeyLebel.Controls.Add(Me.lblKeyLebel, 0, 0)
    Me.tblKeyLebel.Controls.Add(Me.trkKeyLevel, 0, 1)
    Me.tblKeyLebel.Controls.Add(Me.nudKeyLevel, 0, 4)
    Me.tblKeyLebel.Controls.Add(Me.lblFull, 1, 1)
    Me.tblKeyLebel.Controls.Add(Me.lblNoMix, 1, 3)
    Me.tblKeyLebel.Controls.Add(Me.lblPercent, 1, 4)
    Me.tblKeyLebel.Name = "tblKeyLebel"
    '
    'lblKeyLebel
    '
    resources.ApplyResources(Me.lblKeyLebel, "lblKeyLebel")
    Me.lblKeyLebel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.tblKeyLebel.SetColumnSpan(Me.lblKeyLebel, 2)
    Me.lblKeyLebel.Name = "lblKeyLebel"
    '
    'trkKeyLevel
    '
    resources.ApplyResources(Me.trkKeyLevel, "trkKeyLevel")
    Me.trkKeyLevel.Maximum = 100
    Me.trkKeyLevel.Name = "trkKeyLevel"
    Me.tblKeyLebel.SetRowSpan(Me.trkKeyLevel, 3)
    Me.trkKeyLevel.TickFrequency = 10
    Me.trkKeyLevel.TickStyle = System.Windows.Forms.TickStyle.Both
    '
    'nudKeyLevel
    '
    resources.ApplyResources(Me.nudKeyLevel, "nudKeyLevel")
    Me.nudKeyLevel.Name = "nudKeyLevel"
    '
    'lblFull
    '
    resources.ApplyResources(Me.lblFull, "lblFull")
    Me.lblFull.Name = "lblFull"
    '
    'lblNoMix
    '
    resources.ApplyResources(Me.lblNoMix, "lblNoMix")
    Me.lblNoMix.Name = "lblNoMix"
    '
    'lblPercent
    '
    resources.ApplyResources(Me.lblPercent, "lblPercent")
    Me.lblPercent.Name = "lblPercent"
    '
    'grpPreview
    '
    Me.grpPreview.Controls.Add(Me.rbMix)
    Me.grpPreview.Controls.Add(Me.rbKey)
    Me.grpPreview.Controls.Add(Me.rbFill)
    resources.ApplyResources(Me.grpPreview, "grpPreview")
    Me.grpPreview.Name = "grpPreview"
    Me.grpPreview.TabStop = False
    '
    'rbMix
    '
    resources.ApplyResources(Me.rbMix, "rbMix")
    Me.rbMix.Name = "rbMix"
    Me.rbMix.TabStop = True
    Me.rbMix.UseVisualStyleBackColor = True
    '
    'rbKey
    '
    resources.ApplyResources(Me.rbKey, "rbKey")
    Me.rbKey.Name = "rbKey"
    Me.rbKey.TabStop = True
    Me.rbKey.UseVisualStyleBackColor = True
    '
    'rbFill
    '
    resources.ApplyResources(Me.rbFill, "rbFill")
    Me.rbFill.Checked = True
    Me.rbFill.Name = "rbFill"
    Me.rbFill.TabStop = True
    Me.rbFill.UseVisualStyleBackColor = True
    '
    'pnlPreview
    '
    Me.pnlPreview.BackColor = My.MySettings.Default.BackColor
    Me.pnlPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.pnlPreview.Controls.Add(Me.picPreview)
    Me.pnlPreview.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", My.MySettings.Default, "BackColor", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
    resources.ApplyResources(Me.pnlPreview, "pnlPreview")
    Me.pnlPreview.Name = "pnlPreview"
    Me.tblPreview.SetRowSpan(Me.pnlPreview, 2)
    '
    'picPreview
    '
    Me.picPreview.BackColor = System.Drawing.Color.Transparent
    Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.picPreview.Cursor = System.Windows.Forms.Cursors.SizeAll
    resources.ApplyResources(Me.picPreview, "picPreview")
    Me.picPreview.Name = "picPreview"
    Me.picPreview.TabStop = False
    '
    'dlgOpen
    '
    resources.ApplyResources(Me.dlgOpen, "dlgOpen")
    '
    'dlgSave
    '
    resources.ApplyResources(Me.dlgSave, "dlgSave")
    '
    'tblLayout
    '
    resources.ApplyResources(Me.tblLayout, "tblLayout")
    Me.tblLayout.Controls.Add(Me.tblParam, 0, 0)
    Me.tblLayout.Controls.Add(Me.tblPreview, 0, 2)
    Me.tblLayout.Name = "tblLayout"
    '
    'tblParam
    '
    resources.ApplyResources(Me.tblParam, "tblParam")
    Me.tblParam.Controls.Add(Me.lblIndex, 0, 0)
    Me.tblParam.Controls.Add(Me.tblSaveFile, 13, 1)
    Me.tblParam.Controls.Add(Me.lblSaveFile, 13, 0)
    Me.tblParam.Controls.Add(Me.lblTitle, 0, 1)
    Me.tblParam.Controls.Add(Me.btnPicture, 11, 1)
    Me.tblParam.Controls.Add(Me.lblPicture, 11, 0)
    Me.tblParam.Controls.Add(Me.txtTitle, 0, 2)
    Me.tblParam.Controls.Add(Me.cmbIndex, 1, 0)
    Me.tblParam.Controls.Add(Me.lblFormat, 3, 0)
    Me.tblParam.Controls.Add(Me.cmbKeyMode, 9, 2)
    Me.tblParam.Controls.Add(Me.tblLoadFile, 8, 1)
    Me.tblParam.Controls.Add(Me.lblKeyMode, 8, 2)
    Me.tblParam.Controls.Add(Me.lblPosition, 6, 0)
    Me.tblParam.Controls.Add(Me.lblLoadFile, 8, 0)
    Me.tblParam.Controls.Add(Me.cmbFormat, 4, 0)
    Me.tblParam.Controls.Add(Me.chkCorrSD, 3, 2)
    Me.tblParam.Controls.Add(Me.cmbSize, 4, 1)
    Me.tblParam.Controls.Add(Me.lblSize, 3, 1)
    Me.tblParam.Controls.Add(Me.tblPosition, 6, 1)
    Me.tblParam.Name = "tblParam"
    '
    'tblSaveFile
    '
    resources.ApplyResources(Me.tblSaveFile, "tblSaveFile")
    Me.tblSaveFile.Controls.Add(Me.btnSaveKey, 1, 0)
    Me.tblSaveFile.Controls.Add(Me.btnSaveFill, 0, 0)
    Me.tblSaveFile.Name = "tblSaveFile"
    '
    'tblLoadFile
    '
    resources.ApplyResources(Me.tblLoadFile, "tblLoadFile")
    Me.tblParam.SetColumnSpan(Me.tblLoadFile, 2)
    Me.tblLoadFile.Controls.Add(Me.btnLoadFill, 0, 0)
    Me.tblLoadFile.Controls.Add(Me.btnLoadKey, 1, 0)
    Me.tblLoadFile.Name = "tblLoadFile"
    '
    'tblPosition
    '
    resources.ApplyResources(Me.tblPosition, "tblPosition")
    Me.tblPosition.Controls.Add(Me.lblPosX, 0, 0)
    Me.tblPosition.Controls.Add(Me.nudPosY, 1, 1)
    Me.tblPosition.Controls.Add(Me.lblPosY, 1, 0)
    Me.tblPosition.Controls.Add(Me.nudPosX, 0, 1)
    Me.tblPosition.Name = "tblPosition"
    Me.tblParam.SetRowSpan(Me.tblPosition, 2)
    '
    'tblPreview
    '
    resources.ApplyResources(Me.tblPreview, "tblPreview")
    Me.tblPreview.Controls.Add(Me.pnlPreview, 0, 0)
    Me.tblPreview.Controls.Add(Me.grpPreview, 2, 0)
    Me.tblPreview.Controls.Add(Me.tblKeyLebel, 2, 1)
    Me.tblPreview.Name = "tblPreview"
    '
    'txtTitle
    '
    Me.tblParam.SetColumnSpan(Me.txtTitle, 2)
    resources.ApplyResources(Me.txtTitle, "txtTitle")
    Me.txtTitle.Name = "txtTitle"
    '
    'LogoEditForm
    '
    Me.AcceptButton = Me.btnPicture
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.tblLayout)
    Me.Name = "LogoEditForm"
    CType(Me.nudPosX, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudPosY, System.ComponentModel.ISupportInitialize).EndInit()
    Me.tblKeyLebel.ResumeLayout(False)
    Me.tblKeyLebel.PerformLayout()
    CType(Me.trkKeyLevel, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.nudKeyLevel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpPreview.ResumeLayout(False)
    Me.grpPreview.PerformLayout()
    Me.pnlPreview.ResumeLayout(False)
    CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
    Me.tblLayout.ResumeLayout(False)
    Me.tblLayout.PerformLayout()
    Me.tblParam.ResumeLayout(False)
    Me.tblParam.PerformLayout()
    Me.tblSaveFile.ResumeLayout(False)
    Me.tblLoadFile.ResumeLayout(False)
    Me.tblPosition.ResumeLayout(False)
    Me.tblPosition.PerformLayout()
    Me.tblPreview.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents tblKeyLebel As System.Windows.Forms.TableLayoutPanel
  Private WithEvents grpPreview As System.Windows.Forms.GroupBox
  Private WithEvents pnlPreview As System.Windows.Forms.Panel
  Private WithEvents lblIndex As System.Windows.Forms.Label
  Private WithEvents lblFormat As System.Windows.Forms.Label
  Private WithEvents cmbFormat As System.Windows.Forms.ComboBox
  Private WithEvents lblSize As System.Windows.Forms.Label
  Private WithEvents cmbSize As System.Windows.Forms.ComboBox
  Private WithEvents lblKeyMode As System.Windows.Forms.Label
  Private WithEvents cmbKeyMode As System.Windows.Forms.ComboBox
  Private WithEvents lblTitle As System.Windows.Forms.Label
  Private WithEvents lblPosition As System.Windows.Forms.Label
  Private WithEvents lblPosX As System.Windows.Forms.Label
  Private WithEvents nudPosX As System.Windows.Forms.NumericUpDown
  Private WithEvents lblPosY As System.Windows.Forms.Label
  Private WithEvents nudPosY As System.Windows.Forms.NumericUpDown
  Private WithEvents lblPicture As System.Windows.Forms.Label
  Private WithEvents btnPicture As System.Windows.Forms.Button
  Private WithEvents lblLoadFile As System.Windows.Forms.Label
  Private WithEvents btnLoadFill As System.Windows.Forms.Button
  Private WithEvents btnLoadKey As System.Windows.Forms.Button
  Private WithEvents lblSaveFile As System.Windows.Forms.Label
  Private WithEvents btnSaveFill As System.Windows.Forms.Button
  Private WithEvents btnSaveKey As System.Windows.Forms.Button
  Private WithEvents rbMix As System.Windows.Forms.RadioButton
  Private WithEvents rbKey As System.Windows.Forms.RadioButton
  Private WithEvents rbFill As System.Windows.Forms.RadioButton
  Private WithEvents lblKeyLebel As System.Windows.Forms.Label
  Private WithEvents trkKeyLevel As System.Windows.Forms.TrackBar
  Private WithEvents nudKeyLevel As System.Windows.Forms.NumericUpDown
  Private WithEvents lblFull As System.Windows.Forms.Label
  Private WithEvents lblNoMix As System.Windows.Forms.Label
  Private WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
  Private WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
  Private WithEvents cmbIndex As System.Windows.Forms.ComboBox
  Private WithEvents lblPercent As System.Windows.Forms.Label
  Private WithEvents chkCorrSD As System.Windows.Forms.CheckBox
  Private WithEvents txtTitle As CYVETRO.lgTextBox
  Private WithEvents tblLayout As System.Windows.Forms.TableLayoutPanel
  Private WithEvents tblLoadFile As System.Windows.Forms.TableLayoutPanel
  Private WithEvents tblSaveFile As System.Windows.Forms.TableLayoutPanel
  Private WithEvents tblPreview As System.Windows.Forms.TableLayoutPanel
  Private WithEvents tblParam As System.Windows.Forms.TableLayoutPanel
  Private WithEvents tblPosition As System.Windows.Forms.TableLayoutPanel
  Private WithEvents picPreview As System.Windows.Forms.PictureBox
End Class
