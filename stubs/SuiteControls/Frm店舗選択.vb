' Stand-in for the suite's store picker (Frm店舗選択.mFrm店舗選択): lists the company's stores with
' codes mintTenpo_S to mintTenpo_E, ticked as chosen last time, and gives the ticks back in
' mudtTENPO_SET on OK. One instance is shown again and again, so it is only hidden on close.
' Only the members that H2543LP calls.
Namespace Frm店舗選択

    Public Class mFrm店舗選択
        Inherits SuiteControls.frm選択Base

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

        ' The stores of the list, in its order, while the picker is shown.
        Private mudtList As New List(Of T_Data)

        Public Sub New()
            MyBase.New(420)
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

        Protected Overrides Sub subTicks_Set()
            Dim intI As Integer
            mintTenpo_Max = mudtList.Count
            ReDim mudtTENPO_SET(mintTenpo_Max - 1)
            For intI = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(intI) = mudtList(intI)
                mudtTENPO_SET(intI).blnTSEL = lstItems.GetItemChecked(intI)
            Next
        End Sub

    End Class

End Namespace
