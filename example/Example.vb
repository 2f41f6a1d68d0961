''' <summary>
''' Runs OCR on the image file named by the first command-line argument, then prints the page text
''' with its overall confidence, followed by each recognized character with its confidence and
''' rectangle. OCR_Init is called first and StandIn_OpenSession supplies the session that every
''' later call takes. The image is loaded into that session and recognized as a page. The text and
''' character data are then read back from the session's latest result before the image is freed.
''' OCR_Done ends the session on both the success and the failed-load paths.
''' </summary>
Module Example

    <DllImport("recoocr.dll", EntryPoint:="StandIn_OpenSession")> _
    Private Function StandIn_OpenSession() As Integer
    End Function

    Sub Main(ByVal Args As String())
        Console.WriteLine("OCR_Init: " & OCR_Init("name", "key"))
        Dim Session As Integer = StandIn_OpenSession()
        Dim Image As Integer = OCR_LoadImage(Session, Args(0))
        If Image = 0 Then
            Console.WriteLine("Cannot load " & Args(0))
        Else
            OCR_RecognizePage(Session, Image, 0)
            Dim Text As New StringBuilder(OCR_GetResultLen(Session) + 1)
            OCR_GetResultData(Session, Text)
            Console.WriteLine(Text.ToString().Trim() & " (confidence " & OCR_GetResultConfidence(Session) & ")")
            For Index As Integer = 0 To OCR_GetCharactersCount(Session) - 1
                Dim Character As New StringBuilder(16)
                Dim Confidence, Left, Top, Right, Bottom As Integer
                OCR_GetCharacterData(Session, Index, 0, Character)
                OCR_GetCharacterConfidence(Session, Index, 0, Confidence)
                OCR_GetCharacterRect(Session, Index, Left, Top, Right, Bottom)
                Console.WriteLine(Character.ToString() & " " & Confidence & " " & Left & "," & Top & "," & Right & "," & Bottom)
            Next
            OCR_FreeImage(Session, Image)
        End If
        OCR_Done(Session)
    End Sub

End Module
