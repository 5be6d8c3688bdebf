''' <summary>
''' Keeps the content guide table and saves or loads it as JSON in content.cfg under the data files
''' interface folder. The table has guides 0 to 6, each with categories 0 to 8, and each category
''' has rewards 0 to 15. Saving creates the file if it is missing, then writes the whole array.
''' Loading returns early when the file is absent. Otherwise it deserializes the file, then uses
''' ReDim Preserve at every level so shorter or missing arrays reach the fixed bounds and longer
''' ones are cut. It also sets a zero MapPosition wherever none was read. Only JSON serialization
''' exceptions are caught and reported through GetExceptionInfo.
''' </summary>
Module modEditor_ContentGuide
    Public Const MAX_CONTENTGUIDE As Byte = 6

    Public Const MAX_CONTENTGUIDE_CATEGORY As Byte = 8

    Public Const MAX_CONTENTGUIDE_REWARD As Byte = 15

    Public Structure CGCategoryRec
        Dim Name As String

        Dim Desc As String

        Dim maxlevel As UInt16

        Dim image As Integer

        Dim npc As Integer

        Dim level As Integer

        Dim faceset As Integer

        Dim Reward() As Integer

        Dim Map As Integer

        Dim MapPosition As Vector2

    End Structure

    Public Structure ContentGuideRec
        Dim Name As String

        Dim Category() As CGCategoryRec

    End Structure

    Public ContentGuide(MAX_CONTENTGUIDE) As ContentGuideRec
    Public Sub File_ContentGuide(ByVal Save As Boolean)
        Dim byTrue As Boolean = True

        Dim i As Integer
        Dim z As Integer
        Dim filename As String

        Try
            filename = String.Format("{0}\data files\data\interface\content.cfg", GetAppPath())

            Select Case Save

                Case byTrue

                    If Not FileExist(filename) Then
                        System.IO.File.Create(filename).Dispose()
                    End If

                    Call New clsCFG(filename).SaveFile(New clsJSON().ToJSON(ContentGuide))

                Case Else

                    If (Not FileExist(filename)) Then Return

                    ContentGuide = New clsJSON().ToStruct(Of ContentGuideRec())(New clsCFG(filename).LoadFile())

                    ReDim Preserve ContentGuide(MAX_CONTENTGUIDE)

                    For i = 0 To MAX_CONTENTGUIDE
                        With ContentGuide(i)
                            ReDim Preserve .Category(MAX_CONTENTGUIDE_CATEGORY)

                            For z = 0 To MAX_CONTENTGUIDE_CATEGORY

                                If IsNothing(.Category(z).MapPosition) Then
                                    .Category(z).MapPosition = New Vector2(0, 0)
                                End If

                                ReDim Preserve .Category(z).Reward(MAX_CONTENTGUIDE_REWARD)
                            Next z
                        End With
                    Next i

            End Select

        Catch exception As Newtonsoft.Json.JsonSerializationException
            GetExceptionInfo(exception, True, False)

        End Try

    End Sub

End Module
