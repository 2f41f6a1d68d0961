' Declares Shared P/Invoke entry points into the native recoocr.dll, with sessions and image
' handles passed as Integer and strings marshalled as ANSI. An image is loaded into an Integer
' handle, which one of the Recognize calls takes as DIBIn together with the session. Results are
' then read back through the GetResult and GetCharacter calls on the same session. The image
' handle goes to OCR_FreeImage and the session to OCR_Done.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Holds only declarations and no instance state, so callers use the members through the class name
''' without creating an OCRDemo.
''' </summary>
Public Class OCRDemo

    'MODAL OCR FUNCTIONS DEFINITIONS
    '(ADVANCED READER SDK)

    <DllImport("recoocr.dll", EntryPoint:="OCR_Init", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_Init(ByVal Name As String, ByVal Key As String) As Integer
    End Function
    ''' <summary>
    ''' Nothing releases the session automatically; this call must be made explicitly.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_Done", CharSet:=CharSet.Ansi)> _
    Public Shared Sub OCR_Done(ByVal Session As Integer)
    End Sub
    ''' <summary>
    ''' Each Recognize call takes the same three Integers: session, image handle and an Options
    ''' value passed through unchanged to native code.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_RecognizeChar", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_RecognizeChar(ByVal Session As Integer, ByVal DIBIn As Integer, ByVal Options As Integer) As Integer
    End Function
    <DllImport("recoocr.dll", EntryPoint:="OCR_RecognizeWord", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_RecognizeWord(ByVal Session As Integer, ByVal DIBIn As Integer, ByVal Options As Integer) As Integer
    End Function
    <DllImport("recoocr.dll", EntryPoint:="OCR_RecognizeLine", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_RecognizeLine(ByVal Session As Integer, ByVal DIBIn As Integer, ByVal Options As Integer) As Integer
    End Function
    <DllImport("recoocr.dll", EntryPoint:="OCR_RecognizeParagraph", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_RecognizeParagraph(ByVal Session As Integer, ByVal DIBIn As Integer, ByVal Options As Integer) As Integer
    End Function
    ''' <summary>
    ''' Reads a length from the session's last result, which suits sizing the StringBuilder for
    ''' OCR_GetResultData.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_GetResultLen", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_GetResultLen(ByVal Session As Integer) As Integer
    End Function
    <DllImport("recoocr.dll", EntryPoint:="OCR_RecognizePage", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_RecognizePage(ByVal Session As Integer, ByVal DIBIn As Integer, ByVal Options As Integer) As Integer
    End Function
    <DllImport("recoocr.dll", EntryPoint:="OCR_GetResultConfidence", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_GetResultConfidence(ByVal Session As Integer) As Integer
    End Function
    ''' <summary>
    ''' A StringBuilder is marshalled as a writable ANSI buffer of its Capacity, so Capacity must be
    ''' set large enough before the call because the native code writes in place.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_GetResultData", CharSet:=CharSet.Ansi)> _
    Public Shared Sub OCR_GetResultData(ByVal Session As Integer, ByVal Buffer As StringBuilder)
    End Sub
    <DllImport("recoocr.dll", EntryPoint:="OCR_GetCharacterData", CharSet:=CharSet.Ansi)> _
    Public Shared Sub OCR_GetCharacterData(ByVal Session As Integer, ByVal CharIndex As Integer, ByVal CharAlt As Integer, ByVal Buffer As StringBuilder)
    End Sub
    ''' <summary>
    ''' Confidence is ByRef, so the marshaller passes a pointer and the caller's variable is
    ''' overwritten with the native value.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_GetCharacterConfidence", CharSet:=CharSet.Ansi)> _
    Public Shared Sub OCR_GetCharacterConfidence(ByVal Session As Integer, ByVal CharIndex As Integer, ByVal CharAlt As Integer, ByRef Confidence As Integer)
    End Sub
    ''' <summary>
    ''' All four edges come back through ByRef pointers.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_GetCharacterRect", CharSet:=CharSet.Ansi)> _
    Public Shared Sub OCR_GetCharacterRect(ByVal Session As Integer, ByVal CharIndex As Integer, ByRef Left As Integer, ByRef Top As Integer, ByRef Right As Integer, ByRef Bottom As Integer)
    End Sub
    ''' <summary>
    ''' Pairs with OCR_GetCharactersCount to bound the CharIndex and CharAlt values used by the
    ''' per-character calls above.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_GetCharacterAlternativesCount", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_GetCharacterAlternativesCount(ByVal Session As Integer, ByVal CharIndex As Integer) As Integer
    End Function
    <DllImport("recoocr.dll", EntryPoint:="OCR_GetCharactersCount", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_GetCharactersCount(ByVal Session As Integer) As Integer
    End Function
    <DllImport("recoocr.dll", EntryPoint:="OCR_SetParameter", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_SetParameter(ByVal Session As Integer, ByVal ParameterIndex As Integer, ByVal ParameterValue As Integer) As Integer
    End Function
    ''' <summary>
    ''' FileName is converted to the system ANSI code page, so path characters outside it do not
    ''' reach native code unchanged.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_LoadImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function OCR_LoadImage(ByVal Session As Integer, ByVal FileName As String) As Integer
    End Function
    ''' <summary>
    ''' Takes the Integer handle from OCR_LoadImage.
    ''' </summary>
    <DllImport("recoocr.dll", EntryPoint:="OCR_FreeImage", CharSet:=CharSet.Ansi)> _
    Public Shared Sub OCR_FreeImage(ByVal Session As Integer, ByVal DIBHandle As Integer)
    End Sub

End Class
