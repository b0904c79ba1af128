' Stand-ins for the suite's master classes (clsSYSTM, clsSNAME, clsTANTO, clsTENPO, clsHINBAN,
' clsSYOHN, clsBUMON, clsTAXMF; not available here). Each reads its master through the connection
' handed to it in mcnnMate. Only the members that H2543LP calls.
Imports clsCommDB

Friend Module modMasterRead
    ''' <summary>
    ''' The first row of a query whose bind variables are :P1, :P2, ... in the order of values;
    ''' Nothing when there is none.
    ''' </summary>
    Friend Function fncReadRow(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray values() As Object) As Object()
        Dim cmd As New OracleCommand(strSQL, cnn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.Add("P" & (i + 1), values(i))
        Next
        Dim rd As OracleDataReader = cmd.ExecuteReader()
        Dim row() As Object = Nothing
        If rd.Read() Then
            ReDim row(rd.FieldCount - 1)
            For i As Integer = 0 To rd.FieldCount - 1
                row(i) = rd.GetValue(i)
            Next
        End If
        rd.Close()
        Return row
    End Function
End Module

Namespace clsSYSTM
    Public Class mclsSYSTM
        Public Structure SYSTM_Data
            Public mintKAISYA As Integer
            Public mintHASU As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mudtSYSTM(0) As SYSTM_Data

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>
        ''' The system master row of mudtSYSTM(0).mintKAISYA; False when there is none.
        ''' </summary>
        Public Function fncシステム_get() As Boolean
            Dim row() As Object = fncReadRow(mcnnMate, "SELECT HASU, HAJIME, SIME FROM SYSTM WHERE KAISYA = :P1", mudtSYSTM(0).mintKAISYA)
            If row Is Nothing Then Return False
            mudtSYSTM(0).mintHASU = CInt(row(0))
            mudtSYSTM(0).mintHAJIME = CInt(row(1))
            mudtSYSTM(0).mintSIME = CInt(row(2))
            Return True
        End Function
    End Class
End Namespace

Namespace clsSNAME
    Public Class mclsSNAME
        Public Structure SNAME_Data
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mstrNM As String
            Public mdecVALUE1 As Decimal
            Public mdecVALUE2 As Decimal
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mudtSNAME(0) As SNAME_Data

        ''' <summary>
        ''' The SNAME row of mudtSNAME(0)'s KAISYA, MAIN and SUB; False when there is none.
        ''' </summary>
        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Dim row() As Object = fncReadRow(mcnnMate, "SELECT NM, VALUE1, VALUE2 FROM SNAME WHERE KAISYA = :P1 AND MAIN = :P2 AND SUB = :P3", .mintKAISYA, .mintMAIN, .mlngSUB)
                If row Is Nothing Then Return False
                .mstrNM = If(IsDBNull(row(0)), "", CStr(row(0)))
                .mdecVALUE1 = If(IsDBNull(row(1)), 0D, CDec(row(1)))
                .mdecVALUE2 = If(IsDBNull(row(2)), 0D, CDec(row(2)))
            End With
            Return True
        End Function
    End Class
End Namespace

Namespace clsTANTO
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrTANTO_Name As String = ""

        Public Function fncTANTO_Check() As Boolean
            Dim row() As Object = fncReadRow(mcnnMate, "SELECT NM FROM TANTO WHERE KAISYA = :P1 AND CD = :P2", mintKAISYA, mlngCD)
            If row Is Nothing Then Return False
            mstrTANTO_Name = CStr(row(0))
            Return True
        End Function
    End Class
End Namespace

Namespace clsTENPO
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mstrTENPO_Name As String = ""

        Public Function fncTENPO_Check() As Boolean
            Dim row() As Object = fncReadRow(mcnnMate, "SELECT NM FROM TENPO WHERE KAISYA = :P1 AND CD = :P2", mintKAISYA, mintCD)
            If row Is Nothing Then Return False
            mstrTENPO_Name = CStr(row(0))
            Return True
        End Function
    End Class
End Namespace

Namespace clsHINBAN
    Public Class mclsHINBAN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mintKAISYA As Integer
        Public mstrHINBAN As String = ""
        Public mstrHINBAN_NM As String = ""

        ''' <summary>
        ''' The item number among the products of SYOHN, with the first product name it carries.
        ''' </summary>
        Public Function Fnc品番_Check_2() As Boolean
            Dim row() As Object = fncReadRow(mcnnMate, "SELECT MIN(NM) FROM SYOHN WHERE KAISYA = :P1 AND HINBAN = :P2", mintKAISYA, mstrHINBAN)
            If row Is Nothing OrElse IsDBNull(row(0)) Then Return False
            mstrHINBAN_NM = CStr(row(0))
            Return True
        End Function
    End Class
End Namespace

Namespace clsSYOHN
    Public Class mclsSYOHN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
        Public mintSyohnTenpoLock As Integer
    End Class
End Namespace

Namespace clsBUMON
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
    End Class
End Namespace

Namespace clsTAXMF
    Public Class mclsTAXMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB
    End Class
End Namespace
