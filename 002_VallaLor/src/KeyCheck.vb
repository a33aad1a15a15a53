' Reports whether a key is held down at the moment of the call, treating a negative result from
' the user32 GetAsyncKeyState call as pressed.
Imports System.Windows.Forms

Public Class KeyCheck
    Private Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal key As Keys) As Integer

    Function IsKeyPressed(ByVal key As Keys) As Boolean
        Return (GetAsyncKeyState(key) < 0)
    End Function
End Class
