' Stand-in for the suite's NnsTextBox control: a TextBox that, in NUMBER mode, takes digits only,
' shows them bare while it has the focus and through NnsFormat when it loses it, and checks the
' range (and, for a 0000/00/00 format, the date) on leaving. Only the members that H2543LP calls.
Imports System.ComponentModel
Imports System.Globalization

Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        Public Enum CHAR_MODE
            configurable
        End Enum

        Public Enum USE_MODE
            NUMBER
        End Enum

        ''' <summary>
        ''' Turned off by a form (e.g. while the mouse is on an exit key) to skip the exit check of
        ''' every NnsTextBox.
        ''' </summary>
        Public Shared NnsExitCheckSh As Boolean = True

        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.configurable
        Public Property NnsDecimal As Integer
        Public Property NnsDefault As String = ""
        Public Property NnsErrValue As Boolean
        Public Property NnsExitCheck As Boolean = True
        Public Property NnsFormat As String = ""
        Public Property NnsMaxByte As Integer
        Public Property NnsMaxValue As Decimal
        Public Property NnsMinValue As Decimal
        Public Property NnsMode As USE_MODE = USE_MODE.NUMBER
        Public Property NnsMsg As String = ""
        Public Property NnsNextFocus As Boolean
        Public Property NnsOnlyChar As String = ""
        Public Property NnsSelAll As Boolean
        Public Property Nnsﾏｲﾅｽ As Boolean

        ' The digits of the text, e.g. "2026/11/30" gives "20261130".
        Private Function fncDigits() As String
            Dim strRet As String = ""
            For Each c As Char In Me.Text
                If Char.IsDigit(c) Then strRet &= c
            Next
            Return strRet
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If NnsMode = USE_MODE.NUMBER Then
                If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                End If
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter And NnsNextFocus Then
                e.SuppressKeyPress = True
                Dim frm As Form = Me.FindForm()
                If frm IsNot Nothing Then
                    frm.SelectNextControl(Me, True, True, True, True)
                End If
            End If
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            If NnsMode = USE_MODE.NUMBER Then
                Me.Text = fncDigits()
                If NnsSelAll Then Me.SelectAll()
            End If
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            If NnsMode = USE_MODE.NUMBER Then
                Dim strDigits As String = fncDigits()
                Dim decValue As Decimal = 0
                If strDigits <> "" Then decValue = CDec(strDigits)

                If NnsExitCheck And NnsExitCheckSh Then
                    Dim blnErr As Boolean = decValue < NnsMinValue Or decValue > NnsMaxValue
                    If Not blnErr And NnsFormat = "0000/00/00" Then
                        Dim dtmWork As Date
                        blnErr = Not Date.TryParseExact(Format(decValue, "00000000"), "yyyyMMdd",
                                                        CultureInfo.InvariantCulture, DateTimeStyles.None, dtmWork)
                    End If
                    If blnErr Then
                        MsgBox(NnsMsg)
                        Me.Text = strDigits
                        If NnsSelAll Then Me.SelectAll()
                        e.Cancel = True
                        MyBase.OnValidating(e)
                        Exit Sub
                    End If
                End If

                If strDigits = "" Then
                    Me.Text = ""
                Else
                    Me.Text = Format(decValue, NnsFormat)
                End If
            End If
            MyBase.OnValidating(e)
        End Sub

    End Class

End Namespace
