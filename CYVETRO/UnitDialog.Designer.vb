<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnitDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UnitDialog))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnConnect = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblIP = New System.Windows.Forms.Label
        Me.lblClient = New System.Windows.Forms.Label
        Me.txtClient = New System.Windows.Forms.TextBox
        Me.LgCtrl = New FenveLia.Products.ZENNETIX.Controls.LGCtrl(Me.components)
        Me.ipeAddress = New IPEditBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnConnect, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOK, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnConnect
        '
        resources.ApplyResources(Me.btnConnect, "btnConnect")
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Name = "btnOK"
        '
        'lblIP
        '
        resources.ApplyResources(Me.lblIP, "lblIP")
        Me.lblIP.Name = "lblIP"
        '
        'lblClient
        '
        resources.ApplyResources(Me.lblClient, "lblClient")
        Me.lblClient.Name = "lblClient"
        '
        'txtClient
        '
        resources.ApplyResources(Me.txtClient, "txtClient")
        Me.txtClient.Name = "txtClient"
        Me.txtClient.ReadOnly = True
        '
        'ipeAddress
        '
        Me.ipeAddress.BackColor = System.Drawing.SystemColors.Window
        Me.ipeAddress.IPAddress = CType(resources.GetObject("ipeAddress.IPAddress"), System.Net.IPAddress)
        resources.ApplyResources(Me.ipeAddress, "ipeAddress")
        Me.ipeAddress.Name = "ipeAddress"
        '
        'UnitDialog
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.ipeAddress)
        Me.Controls.Add(Me.txtClient)
        Me.Controls.Add(Me.lblClient)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnitDialog"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnOK As System.Windows.Forms.Button

    Private WithEvents btnCancel As System.Windows.Forms.Button

    Private WithEvents btnConnect As System.Windows.Forms.Button
    Private WithEvents lblIP As System.Windows.Forms.Label
    Private WithEvents lblClient As System.Windows.Forms.Label
    Private WithEvents txtClient As System.Windows.Forms.TextBox
    Private WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Private WithEvents LgCtrl As FenveLia.Products.ZENNETIX.Controls.LGCtrl
  Friend WithEvents ipeAddress As IPEditBox
End Class
