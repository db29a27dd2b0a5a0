''' <summary>
''' Carries an operation outcome as a success flag, a message and an integer code, which default to
''' False, "" and 0. Each constructor sets a prefix of these in that order. ToString is declared
''' Overloads, not Overrides, so its formatted text appears only when called through a
''' BooleanResult-typed reference.
''' </summary>
Public Class BooleanResult
    Public Property Result As Boolean = False
    Public Property Message As String = ""
    Public Property ResultCode As Integer = 0

    Public Sub New()

    End Sub

    Public Sub New(ByVal ret As Boolean)
        Result = ret
        Message = ""
    End Sub

    Public Sub New(ByVal ret As Boolean, ByVal msg As String)
        Result = ret
        Message = msg
    End Sub


    Public Sub New(ByVal ret As Boolean, ByVal msg As String, ByVal resultCode As Integer)
        Result = ret
        Message = msg
        Me.ResultCode = resultCode
    End Sub

    Public Overloads Function ToString() As String
        Return "Result: " & Result.ToString & ", Message: " & Message & ", Result Code: " & ResultCode
    End Function
End Class
