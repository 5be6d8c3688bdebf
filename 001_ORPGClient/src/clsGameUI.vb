''' <summary>
''' Pairs a UI number, fixed by the constructor, with a public Signal flag.
''' </summary>
Public Class clsGameUI
    Public Signal As Boolean
    Public Num As Integer

    Public Sub New(uiNum As Integer)
        Num = uiNum
    End Sub
End Class
