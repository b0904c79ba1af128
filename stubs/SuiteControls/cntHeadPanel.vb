' Stand-in for the suite's cntHeadPanel control (namespace cntHaedPanel, spelt so): the header of a
' window with the title, program id and version, store, terminal, staff and printer. Only the
' members that H2543LP calls.
Namespace cntHaedPanel

    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>
        ''' 0 title, 1 program id, 2 version, 3/4 store caption and code, 5/6 terminal caption and
        ''' number, 7/8 staff caption and code, 9 staff name, 11 printer. 10 is not shown.
        ''' </summary>
        Public mcntHP_NAME(11) As String

        Private mlbl(11) As Label

        Public Sub New()
            Me.Size = New Size(1012, 96)
            Me.TabStop = False

            Dim intI As Integer
            For intI = 0 To 11
                mlbl(intI) = New Label
                mlbl(intI).AutoSize = False
                mlbl(intI).TextAlign = ContentAlignment.MiddleLeft
                mlbl(intI).Font = New Font(Me.Font.FontFamily, 11)
            Next

            ' The title, large, at the top left.
            subPlace(0, 8, 8, 640, 40)
            mlbl(0).Font = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)
            ' Program id and version at the top right.
            subPlace(1, 800, 8, 90, 22)
            subPlace(2, 890, 8, 116, 22)
            ' Store, terminal and staff on the bottom row.
            subPlace(3, 8, 68, 80, 22)
            subPlace(4, 88, 68, 60, 22)
            subPlace(5, 156, 68, 80, 22)
            subPlace(6, 236, 68, 50, 22)
            subPlace(7, 294, 68, 64, 22)
            subPlace(8, 358, 68, 60, 22)
            subPlace(9, 418, 68, 240, 22)
            ' The printer at the bottom right.
            subPlace(11, 666, 68, 340, 22)
            mlbl(3).TextAlign = ContentAlignment.MiddleRight
            mlbl(5).TextAlign = ContentAlignment.MiddleRight
            mlbl(7).TextAlign = ContentAlignment.MiddleRight

            mcntHP_Init()
        End Sub

        Private Sub subPlace(ByVal intI As Integer, ByVal intX As Integer, ByVal intY As Integer, ByVal intW As Integer, ByVal intH As Integer)
            mlbl(intI).Location = New Point(intX, intY)
            mlbl(intI).Size = New Size(intW, intH)
            Me.Controls.Add(mlbl(intI))
        End Sub

        Public Sub mcntHP_Init()
            Dim intI As Integer
            For intI = 0 To 11
                mcntHP_NAME(intI) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            Dim intI As Integer
            For intI = 0 To 11
                mlbl(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub

    End Class

End Namespace
