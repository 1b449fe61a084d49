Imports System.Reflection
Imports System.Windows.Forms
Imports Licenses

Public Class LicenseToolTests

    ''' <summary>
    ''' The tool's form, run as the program runs it, reports the missing database in its message
    ''' box and closes. A timer on the same thread reads the box and presses OK.
    ''' </summary>
    <Fact>
    Public Sub MissingDatabaseIsReportedAndToolCloses()
        Dim expected = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ValneRio\mileLio Enterprise edition\database.mdb"
        Dim shown As String = Nothing
        Dim caption As String = Nothing
        Dim ticks = 0
        Dim form As New frmLicense
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ticks += 1
                For Each f As Form In Application.OpenForms
                    If f.GetType().Name = "MessageBoxForm" Then
                        f.DialogResult = DialogResult.OK
                        caption = f.Text
                        ' Mono's message box keeps its text in this field.
                        shown = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
                        Return
                    End If
                Next
                If ticks > 300 Then timer.Stop() : form.Close()
            End Sub
        timer.Start()
        Application.Run(form)
        timer.Stop()

        Assert.Equal("Error occured: Could not locate database " & expected, shown)
        Assert.Equal("mileLio Enterprise edition", caption)
        Assert.True(form.IsDisposed)
    End Sub

    ''' <summary>
    ''' The cipher of the licence tool: DecryptText gives back the text that EncryptText turned into
    ''' three digits a character.
    ''' </summary>
    <Fact>
    Public Sub CipherGivesTheTextBack()
        ' Jet is missing here, so the constructor stops in LoadData; by then the class has set
        ' its own key, and the instance is kept.
        Dim lic As clsLicense = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(clsLicense))
        Dim ex = Assert.Throws(Of TargetInvocationException)(
            Sub() GetType(clsLicense).GetConstructor({GetType(String)}).Invoke(lic, {Path.Combine(Path.GetTempPath(), "none.mdb")}))
        Assert.Equal("OleDb is not implemented.", ex.InnerException.Message)

        Dim text = "Signs in the hall, 24 hours a day."
        Dim code As String = lic.EncryptText(text)
        Assert.Matches("^[0-9]{" & 3 * text.Length & "}$", code)
        Assert.Equal(text, lic.DecryptText(code))
    End Sub

End Class
