' Part of the stand-in pickers (Frm店舗選択, Frm品番選択): a dialog with a ticked list, OK and
' キャンセル. OK hands the ticks back through subTicks_Set and sets mblnOutFlag; キャンセル clears it.
Namespace SuiteControls

    Public MustInherit Class frm選択Base
        Inherits Form

        Public mblnOutFlag As Boolean
        Public lstItems As New CheckedListBox
        Public btnOK As New Button
        Public btnCancel As New Button

        Protected Sub New(ByVal intWidth As Integer)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.ControlBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Font = New Font(Me.Font.FontFamily, 12)
            Me.ClientSize = New Size(intWidth, 520)

            ' The buttons on a strip at the foot, the list filling the rest.
            Dim pnlButtons As New Panel
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.Height = 56

            btnOK.Text = "OK"
            btnOK.Size = New Size(100, 40)
            btnOK.Location = New Point(intWidth - 230, 8)
            AddHandler btnOK.Click, AddressOf btnOK_Click
            pnlButtons.Controls.Add(btnOK)

            btnCancel.Text = "キャンセル"
            btnCancel.Size = New Size(120, 40)
            btnCancel.Location = New Point(intWidth - 126, 8)
            AddHandler btnCancel.Click, AddressOf btnCancel_Click
            pnlButtons.Controls.Add(btnCancel)

            lstItems.Dock = DockStyle.Fill
            lstItems.CheckOnClick = True
            lstItems.IntegralHeight = False

            Me.Controls.Add(lstItems)
            Me.Controls.Add(pnlButtons)

            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>
        ''' Gives the list and its ticks back to the caller's fields.
        ''' </summary>
        Protected MustOverride Sub subTicks_Set()

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            subTicks_Set()
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
            mblnOutFlag = False
            Me.DialogResult = DialogResult.Cancel
        End Sub

    End Class

End Namespace
