' Declares PartyClass with the single empty method asdf, under strict compiler options.
Option Explicit On
Option Strict On

Public Class PartyClass

    Sub asdf()
    End Sub

End Class
