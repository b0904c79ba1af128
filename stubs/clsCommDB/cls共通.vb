' Stand-in for the suite's cls共通 (not available here): the rounding class, and the classes this
' program only creates and drops.
Namespace cls共通

    ''' <summary>
    ''' Rounds mdecInData to mintInKETA decimals into mdecOutData. Type 1 is 四捨五入 (half away
    ''' from zero), the only type this program asks for.
    ''' </summary>
    Public Class mcls4Out5in
        Public mdecInData As Decimal
        Public mintInType As Integer
        Public mintInKETA As Integer
        Public mdecOutData As Decimal

        Public Sub sub4Out5In()
            If mintInType = 1 Then
                mdecOutData = Math.Round(mdecInData, mintInKETA, MidpointRounding.AwayFromZero)
            Else
                mdecOutData = mdecInData
            End If
        End Sub
    End Class

    Public Class mFrmPassWord
    End Class

    Public Class mCls日付管理
    End Class

    Public Class mclsTAX
    End Class

    Public Class mClsＪＡＮ管理
    End Class

End Namespace
