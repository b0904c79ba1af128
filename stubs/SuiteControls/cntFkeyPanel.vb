' Stand-in for the suite's cntFkeyPanel control: the function-key panel at the foot of a window,
' with twelve key buttons (keys 1-12, or 13-24 while the second set is shown), a guide message and
' a progress bar. Only the members that H2543LP calls.
Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        ''' <summary>
        ''' A key was pressed (by F-key or by a click on its button); e is the key number 1 to 24.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)
        ''' <summary>
        ''' The mouse entered (e True) or left (e False) the button of key intI.
        ''' </summary>
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        ' Index 1 to 24 is the key number; index 0 is not shown.
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ''' <summary>
        ''' 0 the maximum, 1 the value of the progress bar.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer

        ' The form focuses btn12 (実行) so that Enter runs the job.
        Public btn12 As Button

        Private mbtn(12) As Button
        Private lblMsg As Label
        Private pbrBar As ProgressBar
        ' 1 while keys 1-12 are on the buttons, 2 while keys 13-24 are.
        Private mintSet As Integer = 1

        Public Sub New()
            Me.Size = New Size(1012, 100)
            Me.TabStop = False

            lblMsg = New Label
            lblMsg.Location = New Point(4, 4)
            lblMsg.Size = New Size(790, 26)
            lblMsg.BorderStyle = BorderStyle.Fixed3D
            lblMsg.BackColor = Color.White
            lblMsg.TextAlign = ContentAlignment.MiddleLeft
            lblMsg.Font = New Font(Me.Font.FontFamily, 12)
            Me.Controls.Add(lblMsg)

            pbrBar = New ProgressBar
            pbrBar.Location = New Point(800, 6)
            pbrBar.Size = New Size(206, 22)
            Me.Controls.Add(pbrBar)

            Dim intI As Integer
            For intI = 1 To 12
                Dim btn As New Button
                ' Three groups of four keys.
                btn.Location = New Point(4 + (intI - 1) * 82 + ((intI - 1) \ 4) * 10, 34)
                btn.Size = New Size(80, 60)
                btn.TabStop = False
                btn.Tag = intI
                btn.Font = New Font(Me.Font.FontFamily, 11)
                btn.Enabled = False
                AddHandler btn.Click, AddressOf btnKey_Click
                AddHandler btn.MouseEnter, AddressOf btnKey_MouseEnter
                AddHandler btn.MouseLeave, AddressOf btnKey_MouseLeave
                mbtn(intI) = btn
                Me.Controls.Add(btn)
            Next
            btn12 = mbtn(12)

            mcntFP_Init()
        End Sub

        ''' <summary>
        ''' Clears every key, the message and the progress bar.
        ''' </summary>
        Public Sub mcntFP_Init()
            Dim intI As Integer
            For intI = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        ''' <summary>
        ''' 1 shows keys 1-12 on the buttons, 2 keys 13-24, 5 the message, 6 the progress bar.
        ''' </summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim intI As Integer
            Dim intKey As Integer

            Select Case intMode
                Case 1, 2
                    mintSet = intMode
                    For intI = 1 To 12
                        intKey = intI + (intMode - 1) * 12
                        With mbtn(intI)
                            .Text = mcntFPstrL_NAME(intKey) & vbCrLf & mcntFPstrB_NAME(intKey)
                            .Enabled = mcntFPintF_FUNC(intKey)
                            If .Enabled Then
                                .BackColor = mcntFPcolBColor(intKey)
                                .ForeColor = mcntFPcolFColor(intKey)
                            Else
                                .BackColor = SystemColors.Control
                                .ForeColor = SystemColors.GrayText
                            End If
                        End With
                    Next
                Case 5
                    lblMsg.Text = mcntFPstrMsg
                    lblMsg.Refresh()
                Case 6
                    pbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    pbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), pbrBar.Maximum)
                    pbrBar.Refresh()
            End Select
        End Sub

        ''' <summary>
        ''' An F-key was pressed: raises cntFkey_Down for the key shown on button intI (intI + 12
        ''' while the second set is shown), when that key is enabled.
        ''' </summary>
        Public Sub cntFkey_Down_Chk(ByVal intI As Integer)
            Dim intKey As Integer = fncKey(intI)
            If intKey < 1 Or intKey > 24 Then Exit Sub
            If mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Function fncKey(ByVal intI As Integer) As Integer
            If intI <= 12 And mintSet = 2 Then
                Return intI + 12
            End If
            Return intI
        End Function

        Private Sub btnKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(DirectCast(sender, Control).Tag))
        End Sub

        Private Sub btnKey_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(True, fncKey(CInt(DirectCast(sender, Control).Tag)))
        End Sub

        Private Sub btnKey_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(False, fncKey(CInt(DirectCast(sender, Control).Tag)))
        End Sub

    End Class

End Namespace
