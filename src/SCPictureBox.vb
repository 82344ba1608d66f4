''' <summary>
''' Extends PictureBox to handle WM_GESTURE window messages. It reads the gesture details through
''' GetGestureInfo, closes the gesture handle, and raises Gesture with the gesture id, location and
''' both arguments. A gesture message is not passed on to the base handler; every other message is.
''' </summary>
Public Class SCPictureBox
    Inherits PictureBox

    Public Event Gesture(nGestureID As Integer, X As Integer, Y As Integer, Argument1 As Integer, Argument2 As Integer)

    Protected Overrides Sub WndProc(ByRef m As Message)

        Select Case m.Msg

            Case WM_GESTURE
                Dim tGesInfo As GESTUREINFOTYPE

                tGesInfo.cbSize = Len(tGesInfo)

                GetGestureInfo(m.LParam.ToInt32(), tGesInfo)
                CloseGestureInfoHandle(m.LParam.ToInt32())

                RaiseEvent Gesture(tGesInfo.dwID, tGesInfo.ptsLocationX, tGesInfo.ptsLocationY, tGesInfo.ullArguments1, tGesInfo.ullArguments2)

            Case Else
                MyBase.WndProc(m)
        End Select

    End Sub

End Class
