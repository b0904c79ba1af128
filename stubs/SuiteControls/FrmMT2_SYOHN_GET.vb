' Stand-in for the suite's product lookup form (FrmMT2_SYOHN_GET.mFrmMT2_SYOHN_GET). No job of
' H2543LP opens it; only the public fields the program sets are here.
Namespace FrmMT2_SYOHN_GET

    Public Class mFrmMT2_SYOHN_GET
        Inherits Form

        Public mcnnMate As OracleConnection
        Public mobjCmn As mclsCommDB

    End Class

End Namespace
