''' <summary>
''' Switches the interface language and checks that labels and the translated log follow it while
''' the English log stays English. The teardown returns to English, so later tests see English text.
''' </summary>
<TestFixture>
Public Class LanguageTests

    <TearDown>
    Public Sub BackToEnglish()
        Loaded().cmbLanguages.SelectedItem = "English"
    End Sub

    <Test>
    Public Sub ChoosingALanguageRelabelsTheWindowAndWritesTheTranslatedLog()
        Dim f As frmMain = Loaded()
        Dim en As New MemoryStream(), de As New MemoryStream()
        ' Both logs go to memory streams with AutoFlush, so their bytes can be read right after
        ' WriteText without closing the writers.
        logEN = New StreamWriter(en) With {.AutoFlush = True}
        logLang = New StreamWriter(de) With {.AutoFlush = True}

        f.cmbLanguages.SelectedItem = "Deutsch"
        WriteText(105)

        Assert.That(f.lblTotalProgress.Text, [Is].EqualTo("Gesamtfortschritt:"))
        Assert.That(System.Text.Encoding.UTF8.GetString(de.ToArray()), Does.Contain("Suchlauf abgeschlossen."))
        Assert.That(System.Text.Encoding.UTF8.GetString(en.ToArray()), Does.Contain("Scan complete."))
    End Sub

    <Test>
    Public Sub EveryLanguageFileHoldsTheLinesTheCodeIndexes()
        Dim f As frmMain = Loaded()
        ' Null-stream writers take the log output, since this test checks only the details box and
        ' the language lines.
        logEN = New StreamWriter(Stream.Null)
        logLang = New StreamWriter(Stream.Null)

        For Each language As String In {"Albanian", "Arabic", "Brazillian", "Chinese (Simplified)", "Chinese (Traditional)", _
                "Danish", "Dutch", "English", "Estonian", "French", "German", "Greek", "Hebrew", "Hungarian", "Italian", _
                "Korean", "Norwegian", "Polish", "Portuguese", "Russian", "Spanish", "Swedish", "Turkish"}
            ' Each language file is loaded in turn and must serve every index the code asks for.
            ChangeLanguage(language)
            ' Line 39 is the last one the code reads.
            WriteText(75, "<value>")
            Assert.That(f.txtDetails.Text, Does.EndWith("<value>"), language)
            ' Index 25 must hold no ">>". Every file but English must have its own wording at
            ' index 20, not the English sentence.
            Assert.That(GetLangText(25), Does.Not.Contain(">>"), language)
            If language <> "English" Then Assert.That(GetLangText(20), [Is].Not.EqualTo("No virus detected."), language)
        Next
    End Sub
End Class
