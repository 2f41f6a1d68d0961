''' <summary>
''' Tests the OCR library through xUnit, where each test gets a fresh instance, so the field
''' initializer opens a new session per test and Dispose ends it with OCR_Done. Result asserts that
''' a recognition status is zero and returns the session's trimmed result text. Recognized loads a
''' file and recognizes it as a whole page through Result. The tests rely on the image files
''' hello.png and q.png, whose expected text is "Hello world" and "Q".
''' </summary>
Public Class OCRDemoTests
    Implements IDisposable

    <DllImport("recoocr.dll", EntryPoint:="StandIn_OpenSession")> _
    Private Shared Function StandIn_OpenSession() As Integer
    End Function

    Private ReadOnly Session As Integer = StandIn_OpenSession()

    Public Sub Dispose() Implements IDisposable.Dispose
        OCR_Done(Session)
    End Sub

    Private Function Result(ByVal Status As Integer) As String
        Assert.Equal(0, Status)
        Dim Buffer As New StringBuilder(OCR_GetResultLen(Session) + 1)
        OCR_GetResultData(Session, Buffer)
        Return Buffer.ToString().Trim()
    End Function

    Private Function Recognized(ByVal FileName As String) As Integer
        Dim Image As Integer = OCR_LoadImage(Session, FileName)
        ' The status goes through Result so a failed recognition fails the test here, while the
        ' text it returns is ignored.
        Result(OCR_RecognizePage(Session, Image, 0))
        Return Image
    End Function

    <Fact>
    Public Sub LicenceIsRefusedAndSessionEnds()
        Assert.Equal(0, OCR_Init("name", "key"))
        Assert.True(Session > 0)
        Dim Image As Integer = Recognized("hello.png")
        ' After the session is ended, recognition on it must return a negative status, and Dispose
        ' still calls OCR_Done on the same session afterwards.
        OCR_Done(Session)
        Assert.True(OCR_RecognizePage(Session, Image, 0) < 0)
    End Sub

    <Fact>
    Public Sub ImagesLoadAndFree()
        ' A file that cannot be loaded yields image handle 0, the same value Example checks for.
        Assert.Equal(0, OCR_LoadImage(Session, "missing.png"))
        Dim Image As Integer = OCR_LoadImage(Session, "q.png")
        Assert.True(Image > 0)
        OCR_FreeImage(Session, Image)
        ' A freed handle and a handle never issued, 999, are both rejected with a negative status.
        Assert.True(OCR_RecognizePage(Session, Image, 0) < 0)
        Assert.True(OCR_RecognizePage(Session, 999, 0) < 0)
    End Sub

    <Fact>
    Public Sub ParameterKeepsValue()
        ' OCR_SetParameter returns the previous value: it returns 0 when parameter 3 is first set,
        ' 7 when 7 is replaced by 9, and -1 for parameter 99.
        Assert.Equal(0, OCR_SetParameter(Session, 3, 7))
        Assert.Equal(7, OCR_SetParameter(Session, 3, 9))
        Assert.Equal(-1, OCR_SetParameter(Session, 99, 1))
    End Sub

    <Fact>
    Public Sub RecognizesAtEveryLevel()
        Dim Q As Integer = OCR_LoadImage(Session, "q.png")
        Dim Text As Integer = OCR_LoadImage(Session, "hello.png")
        Assert.Equal("Q", Result(OCR_RecognizeChar(Session, Q, 0)))
        Assert.Equal("Q", Result(OCR_RecognizeWord(Session, Q, 0)))
        Assert.Equal("Hello world", Result(OCR_RecognizeLine(Session, Text, 0)))
        Assert.Equal("Hello world", Result(OCR_RecognizeParagraph(Session, Text, 0)))
        Assert.Equal("Hello world", Result(OCR_RecognizePage(Session, Text, 0)))
    End Sub

    <Fact>
    Public Sub ResultHasLengthAndConfidence()
        Recognized("hello.png")
        ' The reported length of 12 is one more than the 11 characters of "Hello world", the text
        ' left after Result trims it.
        Assert.Equal(12, OCR_GetResultLen(Session))
        Assert.InRange(OCR_GetResultConfidence(Session), 50, 100)
    End Sub

    <Fact>
    Public Sub CharactersHaveTextConfidenceAndRectangle()
        Recognized("hello.png")
        ' Ten characters matches "Hello world" without its space, so the space is not counted as a
        ' character.
        Assert.Equal(10, OCR_GetCharactersCount(Session))
        Dim Buffer As New StringBuilder(16)
        OCR_GetCharacterData(Session, 0, 0, Buffer)
        Assert.Equal("H", Buffer.ToString())
        Assert.True(OCR_GetCharacterAlternativesCount(Session, 0) > 0)
        Dim Confidence, Left, Top, Right, Bottom As Integer
        OCR_GetCharacterConfidence(Session, 0, 0, Confidence)
        Assert.InRange(Confidence, 50, 100)
        OCR_GetCharacterRect(Session, 0, Left, Top, Right, Bottom)
        Assert.True(Left < Right AndAlso Right < 200 AndAlso Top < Bottom)
    End Sub

End Class
