Imports FenveLia.Products.ZENNETIX

''' <summary>
''' Every screen the program opens takes its layout and texts from its own resources.
''' </summary>
Public Class FormsTests

    ''' <summary>
    ''' Each form is disposed once checked, so every screen is closed before the next one opens. The
    ''' size compared is ClientSize, the area inside the frame, so the expected width and height
    ''' leave out the title bar and borders.
    ''' </summary>
    Private Shared Sub Opens(ByVal form As Form, ByVal title As String, ByVal width As Integer, ByVal height As Integer)
        Using form
            form.Show()
            Assert.Equal(title, form.Text)
            Assert.Equal(New Size(width, height), form.ClientSize)
            ' Laid out: every visible control lies inside the window.
            For Each c In form.Controls.Cast(Of Control)().Where(Function(x) x.Visible)
                ' Only the form's own Controls are walked, not controls nested in panels. Bounds
                ' are in client coordinates, so a control that runs past the right or bottom edge
                ' fails. The message names the form and the control that failed.
                Assert.True(form.ClientRectangle.Contains(c.Bounds), form.Name + "." + c.Name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub EveryScreenOpensLaidOutAndLabelled()
        Ui.Run(Sub()
                   Opens(New MainForm, "ZENNETIX GUI", 760, 460)
                   Opens(New UnitDialog, "Add unit", 330, 120)
                   Opens(New AboutDialog, "About ZENNETIX GUI", 360, 210)
                   Opens(New BackColorDialog, "Background colour", 300, 120)
                   Opens(New PortSettingsDialog, "Port", 280, 90)
                   Opens(New Progress, "Progress", 320, 64)
                   Opens(New WaitForm, "Wait", 340, 70)
                   ' A second WaitForm is made because Opens disposed the first. Only part of the
                   ' message is checked, so the text around it may change.
                   Using wait As New WaitForm
                       Assert.Contains("Writing the logo", wait.Message)
                   End Using
                   Using edit As New LogoEditForm
                       edit.Show()
                       Assert.Equal(LGConst.FormatStrings, Find(Of ComboBox)(edit, "cmbFormat").Items.Cast(Of String)())
                       ' The size box offers only the first four ModeStrings, so the later strings
                       ' must never appear in it.
                       Assert.Equal(LGConst.ModeStrings.Take(4), Find(Of ComboBox)(edit, "cmbSize").Items.Cast(Of String)())
                       Assert.Equal(3, Find(Of ComboBox)(edit, "cmbKeyMode").Items.Count)
                       Dim table = Find(Of TableLayoutPanel)(edit, "tblParam")
                       ' The parameter table has 14 columns, and the title label spans two of
                       ' them. The key-level table has 5 rows.
                       Assert.Equal(14, table.ColumnCount)
                       Assert.Equal(2, table.GetColumnSpan(Find(Of Label)(edit, "lblTitle")))
                       Assert.Equal(5, Find(Of TableLayoutPanel)(edit, "tblKeyLebel").RowCount)
                   End Using
               End Sub)
    End Sub
End Class
