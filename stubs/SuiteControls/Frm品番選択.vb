' Stand-in for the suite's item-number picker (Frm品番選択.mFrm品番選択): lists the company's item
' numbers from SYOHN, ticked as in mudtBUMON_SET, and gives the list back with the ticks on OK. It is
' created anew at each use and opens a connection of its own for the read. Only the members that
' H2543LP calls.
Namespace Frm品番選択

    Public Class mFrm品番選択
        Inherits SuiteControls.frm選択Base

        Public Structure B_Data
            Public strCd As String
            Public strBNM As String
            Public blnBSEL As Boolean
        End Structure

        ''' <summary>
        ''' Passed through untouched.
        ''' </summary>
        Public Structure G_Data
            Public strCd As String
            Public strGNM As String
            Public blnGSEL As Boolean
        End Structure

        Public mstr名称 As String = ""
        Public mintBumon_Max As Integer
        Public mintGroup_Max As Integer
        Public mudtBUMON_SET() As B_Data
        Public mudtGROUP_SET() As G_Data
        Public mstrMakerList As String = ""
        Public mstrBumonList As String = ""

        ' The item numbers of the list, in its order.
        Private mudtList As New List(Of B_Data)

        Public Sub New()
            MyBase.New(520)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            mblnOutFlag = False
            Me.Text = mstr名称
            subList_Read()
            MyBase.OnLoad(e)
        End Sub

        Private Sub subList_Read()
            Dim udtWork As B_Data
            Dim objCommDB As New mclsCommDB
            objCommDB.mstrPATH = Application.StartupPath
            If objCommDB.pfc共通開始(Nothing) = False Then Exit Sub
            If objCommDB.pfcDBOpen() = False Then Exit Sub

            Dim cmd As New OracleCommand("SELECT HINBAN, MIN(NM) AS NM FROM SYOHN WHERE KAISYA = :KAISYA AND LENGTH(TRIM(HINBAN)) > 0 GROUP BY HINBAN ORDER BY HINBAN", objCommDB.mcnnMate)
            cmd.Parameters.Add("KAISYA", CInt(objCommDB.Xml初期設定.Xml会社))

            mudtList.Clear()
            lstItems.Items.Clear()
            Dim rd As OracleDataReader = cmd.ExecuteReader()
            Do While rd.Read()
                udtWork = New B_Data
                udtWork.strCd = CStr(rd("HINBAN"))
                udtWork.strBNM = If(IsDBNull(rd("NM")), "", CStr(rd("NM")))
                udtWork.blnBSEL = fnc前回選択(udtWork.strCd)
                mudtList.Add(udtWork)
                lstItems.Items.Add(udtWork.strCd & " " & udtWork.strBNM, udtWork.blnBSEL)
            Loop
            rd.Close()
            objCommDB.mcnnMate.Close()
        End Sub

        ' True when the item number is ticked in the list handed in.
        Private Function fnc前回選択(ByVal strCd As String) As Boolean
            If mudtBUMON_SET Is Nothing Then Return False
            For Each udt As B_Data In mudtBUMON_SET
                If udt.strCd = strCd And udt.blnBSEL Then Return True
            Next
            Return False
        End Function

        Protected Overrides Sub subTicks_Set()
            Dim intI As Integer
            mintBumon_Max = mudtList.Count
            ReDim mudtBUMON_SET(mintBumon_Max - 1)
            For intI = 0 To mintBumon_Max - 1
                mudtBUMON_SET(intI) = mudtList(intI)
                mudtBUMON_SET(intI).blnBSEL = lstItems.GetItemChecked(intI)
            Next
        End Sub

    End Class

End Namespace
