Imports System.Drawing.Printing

''' <summary>
''' 設定 (F17): the printer of this program, kept in the screen definition file's Xmlプリンター.
''' </summary>
Public Class frmH2543LP_設定
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstPrinter As New ListBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button
    Private lblTitle As New Label

    Public Sub New()
        Dim fntMain As New Font("ＭＳ ゴシック", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))

        lblTitle.Text = "プリンター:"
        lblTitle.Font = fntMain
        lblTitle.SetBounds(12, 12, 360, 20)
        lstPrinter.Font = fntMain
        lstPrinter.SetBounds(12, 36, 360, 150)
        btnOK.Text = "OK"
        btnOK.Font = fntMain
        btnOK.SetBounds(176, 196, 96, 32)
        btnCancel.Text = "キャンセル"
        btnCancel.Font = fntMain
        btnCancel.SetBounds(276, 196, 96, 32)

        Me.Text = "設定"
        Me.BackColor = Color.FromArgb(224, 224, 224)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(384, 240)
        ' Enter clicks OK and Esc clicks Cancel; with the control box hidden, these two buttons
        ' are the dialog's way out.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblTitle, lstPrinter, btnOK, btnCancel})

        ' The list holds the installed printer names, and the saved name is then matched against
        ' them exactly, so a saved printer that is no longer installed leaves no row selected.
        For Each strName As String In PrinterSettings.InstalledPrinters
            lstPrinter.Items.Add(strName)
        Next
        lstPrinter.SelectedItem = fncMainForm().mXml画面定義.Xmlプリンター.Trim
    End Sub

    Private Function fncMainForm() As frmH2543LP
        ' Needs an open frmH2543LP: First throws InvalidOperationException when there is none, and
        ' the constructor already calls this, so the dialog can only be built while that form is
        ' open.
        Return Application.OpenForms.OfType(Of frmH2543LP)().First()
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' With no row selected, OK closes the dialog without calling subPrinter_Save, so the
        ' stored printer stays as it was.
        If lstPrinter.SelectedItem IsNot Nothing Then
            fncMainForm().subPrinter_Save(CStr(lstPrinter.SelectedItem))
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
