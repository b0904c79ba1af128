' Stand-in for the suite's store picker (Frm店舗選択.mFrm店舗選択): lists the company's stores with
' codes mintTenpo_S to mintTenpo_E, ticked as chosen last time, and gives the ticks back in
' mudtTENPO_SET on OK. One instance is shown again and again, so it is only hidden on close.
' Only the members that H2543LP calls.
Namespace Frm店舗選択

    Public Class mFrm店舗選択
        Inherits Form

        Public Structure T_Data
            Public intCd As Integer
            Public strTNM As String
            Public blnTSEL As Boolean
        End Structure

        Public mcnnMate As OracleConnection
        Public gobjcommDB As mclsCommDB
        ''' <summary>
        ''' 1:10店表示 2:20店表示 3:30店表示 4:全店表示 (the list shows all stores whatever it holds).
        ''' </summary>
        Public mint店舗選択 As Integer
        Public mstr名称 As String = ""
        Public mintTenpo_S As Integer
        Public mintTenpo_E As Integer
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As T_Data
        Public mblnOutFlag As Boolean

        Public lstItems As CheckedListBox
        Public btnOK As Button
        Public btnCancel As Button

        ' The stores of the list, in its order, while the picker is shown.
        Private mudtList As New List(Of T_Data)

        Public Sub New()
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.ControlBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Font = New Font(Me.Font.FontFamily, 12)
            Me.ClientSize = New Size(420, 520)

            ' The buttons on a strip at the foot, the list filling the rest.
            Dim pnlButtons As New Panel
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.Height = 56

            btnOK = New Button
            btnOK.Text = "OK"
            btnOK.Size = New Size(100, 40)
            btnOK.Location = New Point(190, 8)
            AddHandler btnOK.Click, AddressOf btnOK_Click
            pnlButtons.Controls.Add(btnOK)

            btnCancel = New Button
            btnCancel.Text = "キャンセル"
            btnCancel.Size = New Size(120, 40)
            btnCancel.Location = New Point(294, 8)
            AddHandler btnCancel.Click, AddressOf btnCancel_Click
            pnlButtons.Controls.Add(btnCancel)

            lstItems = New CheckedListBox
            lstItems.Dock = DockStyle.Fill
            lstItems.CheckOnClick = True
            lstItems.IntegralHeight = False

            Me.Controls.Add(lstItems)
            Me.Controls.Add(pnlButtons)

            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ' Each time the picker is shown, the stores are read into the list afresh.
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            If Me.Visible Then
                mblnOutFlag = False
                Me.Text = mstr名称
                subList_Read()
            End If
            MyBase.OnVisibleChanged(e)
        End Sub

        Private Sub subList_Read()
            Dim udtWork As T_Data
            Dim cmd As New OracleCommand("SELECT CD, NM FROM TENPO WHERE KAISYA = :KAISYA AND CD >= :TENPO_S AND CD <= :TENPO_E ORDER BY CD", mcnnMate)
            cmd.Parameters.Add("KAISYA", CInt(gobjcommDB.Xml初期設定.Xml会社))
            cmd.Parameters.Add("TENPO_S", mintTenpo_S)
            cmd.Parameters.Add("TENPO_E", mintTenpo_E)

            mudtList.Clear()
            lstItems.Items.Clear()
            Dim rd As OracleDataReader = cmd.ExecuteReader()
            Do While rd.Read()
                udtWork = New T_Data
                udtWork.intCd = CInt(rd("CD"))
                udtWork.strTNM = CStr(rd("NM"))
                udtWork.blnTSEL = fnc前回選択(udtWork.intCd)
                mudtList.Add(udtWork)
                lstItems.Items.Add(Format(udtWork.intCd, "00000") & " " & udtWork.strTNM, udtWork.blnTSEL)
            Loop
            rd.Close()
        End Sub

        ' True when the store was ticked in the list given back last time.
        Private Function fnc前回選択(ByVal intCd As Integer) As Boolean
            If mudtTENPO_SET Is Nothing Then Return False
            For Each udt As T_Data In mudtTENPO_SET
                If udt.intCd = intCd And udt.blnTSEL Then Return True
            Next
            Return False
        End Function

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim intI As Integer
            mintTenpo_Max = mudtList.Count
            ReDim mudtTENPO_SET(mintTenpo_Max - 1)
            For intI = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(intI) = mudtList(intI)
                mudtTENPO_SET(intI).blnTSEL = lstItems.GetItemChecked(intI)
            Next
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
            mblnOutFlag = False
            Me.DialogResult = DialogResult.Cancel
        End Sub

    End Class

End Namespace
