Option Explicit On
Imports System.Text
Imports System.IO

Module mdlLanguages
    ''' <summary>
    ''' FileNameCleanUp uses the EXE, COM, CMD and PIF entries, comparing as text, so letter case
    ''' does not matter there.
    ''' </summary>
    Public Const EXE_STRING As String = ".exe"
    Public Const COM_STRING As String = ".com"
    Public Const CMD_STRING As String = ".cmd"
    Public Const BAT_STRING = ".bat"
    Public Const PIF_STRING As String = ".pif"
    Public Const TMP_STRING As String = ".tmp"
    Public Const SCR_STRING As String = ".scr"
    Public Const SYSTEM_STRING As String = "\system\"
    Public Const DRIVERS_STRING As String = "\drivers\"
    Public Const DLLCACHE_STRING As String = "\dllcache\"

    ''' <summary>
    ''' In a resource line, " &gt;&gt; " marks a line break that is replaced with CRLF, and "%%"
    ''' marks where a caller's parameter is inserted.
    ''' </summary>
    Public Const DELIM_NEWLINE As String = " >> "
    Public Const DELIM_PARAM As String = "%%"
    Public Const SPACE_CHAR As String = " "

    Public GUI_START As String
    Public GUI_CLOSE As String
    Public GUI_YES As String
    Public GUI_NO As String
    Public GUI_OK As String
    Public GUI_ABOUT As String

    Dim languageText() As String
    Dim languageDialogue() As String
    Dim englishText() As String

    ''' <summary>
    ''' These are the index of the last GUI line (8) and of the last dialogue line (16); the slicing
    ''' below is derived from them.
    ''' </summary>
    Private Const GUI_END As Short = 8
    Private Const DIALOGUE_END As Short = 16

    ''' <summary>
    ''' These writers are opened elsewhere. WriteText always writes to logEN and writes to logLang
    ''' only when the translated text differs from the English.
    ''' </summary>
    Public logEN As StreamWriter, logLang As StreamWriter

    Public Sub ChangeLanguage(ByVal Language As String)
        '***************************************************************
        'Purpose: Pass in the language used in Registry and load the
        'text contained in the associated language resource
        'Inputs: Language - Language name stored in registry
        'Outputs: Form captions, GUI strings and text arrays updated
        '***************************************************************
        'Loads the required language and translates the text,
        'being careful not to mess around with the strings that
        'should not be translated

        Dim lngTemp() As Byte
        Dim English() As String
        Dim A As Integer

        ' The case labels must match the registry value exactly, including the "Brazillian"
        ' spelling. Any other name, including one that differs only in letter case, falls through
        ' to English.
        Select Case Language
            Case "Albanian"
                lngTemp = My.Resources.resLanguages.Lang_Albanian
            Case "Arabic"
                lngTemp = My.Resources.resLanguages.Lang_Arabic
            Case "Brazillian"
                lngTemp = My.Resources.resLanguages.Lang_Brazilian
            Case "Chinese (Simplified)"
                lngTemp = My.Resources.resLanguages.Lang_Chinese__Simplified_
            Case "Chinese (Traditional)"
                lngTemp = My.Resources.resLanguages.Lang_Chinese__Traditional_
            Case "Danish"
                lngTemp = My.Resources.resLanguages.Lang_Danish
            Case "Dutch"
                lngTemp = My.Resources.resLanguages.Lang_Dutch
            Case "Estonian"
                lngTemp = My.Resources.resLanguages.Lang_Estonian
            Case "French"
                lngTemp = My.Resources.resLanguages.Lang_French
            Case "German"
                lngTemp = My.Resources.resLanguages.Lang_German
            Case "Greek"
                lngTemp = My.Resources.resLanguages.Lang_Greek
            Case "Hebrew"
                lngTemp = My.Resources.resLanguages.Lang_Hebrew
            Case "Hungarian"
                lngTemp = My.Resources.resLanguages.Lang_Hungarian
            Case "Italian"
                lngTemp = My.Resources.resLanguages.Lang_Italian
            Case "Korean"
                lngTemp = My.Resources.resLanguages.Lang_Korean
            Case "Norwegian"
                lngTemp = My.Resources.resLanguages.Lang_Norwegian
            Case "Polish"
                lngTemp = My.Resources.resLanguages.Lang_Polish
            Case "Portuguese"
                lngTemp = My.Resources.resLanguages.Lang_Portuguese
            Case "Russian"
                lngTemp = My.Resources.resLanguages.Lang_Russian
            Case "Spanish"
                lngTemp = My.Resources.resLanguages.Lang_Spanish
            Case "Swedish"
                lngTemp = My.Resources.resLanguages.Lang_Swedish
            Case "Turkish"
                lngTemp = My.Resources.resLanguages.Lang_Turkish
            Case Else
                lngTemp = My.Resources.resLanguages.Lang_English
        End Select
        ' Resources are UTF-16 text with CRLF line breaks, and each line becomes one array entry.
        ' Adding or removing a line in the middle of a resource therefore shifts every later
        ' index.
        English = Split(Encoding.Unicode.GetString(lngTemp), vbCrLf)

        frmMain.lblCurrentOperation.Text = English(0)
        frmMain.lblTotalProgress.Text = English(1)
        frmMain.lblDetails.Text = English(2)
        frmMain.cmdClose.Text = English(3)
        frmMain.cmdStart.Text = English(4)
        frmMain.cmdAbout.Text = English(8)

        GUI_CLOSE = English(3)
        GUI_START = English(4)
        GUI_OK = English(5)
        GUI_YES = English(6)
        GUI_NO = English(7)
        GUI_ABOUT = English(8)

        ReDim languageDialogue(DIALOGUE_END - GUI_END - 1)
        For A = GUI_END + 1 To DIALOGUE_END
            languageDialogue(A - (GUI_END + 1)) = English(A)
        Next A

        ' A resource of N lines has UBound N−1, so this array gets N−17 slots. For example, 40
        ' lines give slots 0–22, and 22 is the highest index WriteText reads. With fewer than 17
        ' lines, the dialogue loop above reads past the end and throws.
        ReDim languageText(UBound(English) - DIALOGUE_END - 1)
        For A = DIALOGUE_END + 1 To UBound(English)
            languageText(A - (DIALOGUE_END + 1)) = English(A)
        Next A
    End Sub

    Public Sub PrepEng()
        '***************************************************************
        'Purpose: Preload the English text
        'Inputs: none
        'Outputs: populates englishText() array with english strings
        '***************************************************************
        Dim lngTemp() As Byte
        Dim English() As String
        Dim A As Integer

        ' This always loads English, whatever language is selected. It uses the same slicing as
        ' the message section of ChangeLanguage, so index n means the same message in both arrays.
        lngTemp = My.Resources.resLanguages.Lang_English
        English = Split(Encoding.Unicode.GetString(lngTemp), vbCrLf)
        ReDim englishText(UBound(English) - DIALOGUE_END - 1)

        For A = DIALOGUE_END + 1 To UBound(English)
            englishText(A - (DIALOGUE_END + 1)) = English(A)
        Next A
    End Sub

    ''' <summary>
    ''' MsgNum is a code in steps of five that maps to a message index out of sequence, e.g. 45 →
    ''' 11, 55 → 8, 75 → 22; any other code gives "Unknown". Param replaces every "%%" in the chosen
    ''' line.
    ''' </summary>
    Public Sub WriteText(ByVal MsgNum As Integer, Optional ByVal Param As String = "", Optional ByVal Param2 As String = "")
        '***************************************************************
        'Purpose: Display the required language text
        'Inputs: MsgNum - message number
        '        Param - text inserted into the message
        'Outputs: GUI detail text and logs updated with message
        '***************************************************************
        Dim msgString As String
        Dim msgStringEN As String

        'Process the message
        Select Case MsgNum
            '-----------------------------------------
            Case 0
                ' Message 0 opens the output. It gets its line breaks from " >> " instead of a
                ' parameter, and it is the only message not prefixed with a newline below, since
                ' StartScan clears the box just before writing it.
                msgString = Replace(languageText(0), DELIM_NEWLINE, vbCrLf)
                msgStringEN = Replace(englishText(0), DELIM_NEWLINE, vbCrLf)
            Case 5
                msgString = Replace(languageText(1), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(1), DELIM_PARAM, Param)
            Case 10
                msgString = languageText(2)
                msgStringEN = englishText(2)
            Case 15
                ' This is a fixed literal that is the same in both strings, so it never reaches
                ' logLang.
                msgString = "SmartScanning AutoRuns..."
                msgStringEN = "SmartScanning AutoRuns..."
            Case 20
                msgString = languageText(3)
                msgStringEN = englishText(3)
            Case 25
                msgString = Replace(languageText(4), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(4), DELIM_PARAM, Param)
            Case 30
                msgString = Replace(languageText(5), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(5), DELIM_PARAM, Param)
            Case 35
                msgString = Replace(languageText(6), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(6), DELIM_PARAM, Param)
            Case 40
                msgString = Replace(languageText(7), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(7), DELIM_PARAM, Param)
            Case 45
                msgString = Replace(languageText(11), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(11), DELIM_PARAM, Param)
            Case 50
                msgString = Replace(languageText(12), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(12), DELIM_PARAM, Param)
            Case 55
                msgString = Replace(languageText(8), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(8), DELIM_PARAM, Param)
            Case 60
                msgString = Replace(languageText(13), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(13), DELIM_PARAM, Param)
            Case 65
                msgString = Replace(languageText(14), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(14), DELIM_PARAM, Param)
            Case 70
                msgString = Replace(languageText(9), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(9), DELIM_PARAM, Param)
            Case 75
                msgString = Replace(languageText(22), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(22), DELIM_PARAM, Param)
            Case 80
                msgString = Replace(languageText(15), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(15), DELIM_PARAM, Param)
            Case 85
                msgString = Replace(languageText(16), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(16), DELIM_PARAM, Param)
            Case 90
                msgString = Replace(languageText(17), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(17), DELIM_PARAM, Param)
            Case 95
                msgString = Replace(languageText(19), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(19), DELIM_PARAM, Param)
            Case 100
                msgString = Replace(languageText(18), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(18), DELIM_PARAM, Param)
            Case 105
                msgString = Replace(languageText(21), DELIM_PARAM, Param)
                msgStringEN = Replace(englishText(21), DELIM_PARAM, Param)
            Case Else
                msgString = "Unknown"
                msgStringEN = "Unknown"
        End Select

        ' Each later message starts on its own line, directly after the previous one.
        If MsgNum <> 0 Then
            msgString = vbCrLf & msgString
            msgStringEN = vbCrLf & msgStringEN
        End If

        frmMain.txtDetails.Text = frmMain.txtDetails.Text & msgString
        ' Moving the caret to the end and scrolling to it keeps the newest message in view.
        frmMain.txtDetails.SelectionStart = frmMain.txtDetails.Text.Length
        frmMain.txtDetails.ScrollToCaret()

        ' English is always logged. With English selected, both strings match for every case, so
        ' logLang receives nothing from this method.
        logEN.Write(msgStringEN)
        If msgString <> msgStringEN Then
            logLang.Write(msgString)
        End If
    End Sub

    ''' <summary>
    ''' Codes 0–25 in steps of five map to dialogue slots 3, 1, 2, 4, 5 and 6, so slots 0 and 7 are
    ''' never returned here. Multi-line entries have " &gt;&gt; " expanded into line breaks for
    ''' message boxes, and any other byte value returns "Unknown".
    ''' </summary>
    Public Function GetLangText(ByVal number As Byte) As String
        '***************************************************************
        'Purpose: Pass in the number of the dialogue to retrieve and
        'return it as language translated
        'Inputs: Number - Dialogue string to get
        'Outputs: Dialogue
        '***************************************************************

        Select Case number
            Case 0
                GetLangText = Replace(languageDialogue(3), DELIM_NEWLINE, vbCrLf)
            Case 5
                GetLangText = languageDialogue(1)
            Case 10
                GetLangText = Replace(languageDialogue(2), DELIM_NEWLINE, vbCrLf)
            Case 15
                GetLangText = Replace(languageDialogue(4), DELIM_NEWLINE, vbCrLf)
            Case 20
                GetLangText = languageDialogue(5)
            Case 25
                GetLangText = Replace(languageDialogue(6), DELIM_NEWLINE, vbCrLf)
            Case Else 'Default unknown type
                GetLangText = "Unknown"
        End Select
    End Function
End Module
