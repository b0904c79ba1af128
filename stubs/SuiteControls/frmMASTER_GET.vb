' Stand-in for the suite's master lookup form (frmMASTER_GET.mfrmMASTER_GET). No job of H2543LP
' opens it; only the public fields the program sets or reads are here.
Namespace frmMASTER_GET

    Public Class mfrmMASTER_GET
        Inherits Form

        Public mcnnMate As OracleConnection
        Public mobjCmn As mclsCommDB

        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String = ""
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String = ""
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        Public mintInMaster As Integer
        Public mintInKaisya As Integer

        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long
        Public mstrOutNM As String = ""

    End Class

End Namespace
