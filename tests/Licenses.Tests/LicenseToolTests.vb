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
    ''' The licence code text: EncryptText gives three digits a character, DecryptText gives the text
    ''' back, and the fields stand where LoadData reads them.
    ''' </summary>
    <Fact>
    Public Sub CodeTextRoundTripKeepsFieldsWhereLoadDataReadsThem()
        ' Jet is missing here, so the constructor stops in LoadData; by then the class has set
        ' its own key, and the instance is kept.
        Dim lic As clsLicense = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(clsLicense))
        Dim ex = Assert.Throws(Of TargetInvocationException)(
            Sub() GetType(clsLicense).GetConstructor({GetType(String)}).Invoke(lic, {Path.Combine(Path.GetTempPath(), "none.mdb")}))
        Assert.Equal("OleDb is not implemented.", ex.InnerException.Message)

        Dim serial = Format(lic.SerialNumber(), "0000000000")
        Dim text = "2 20261215 99991231 000004 000012 " & serial
        Dim code As String = lic.EncryptText(text)
        Assert.Matches("^[0-9]{132}$", code)
        Assert.NotEqual(code, lic.EncryptText("1" & text.Substring(1)))

        Dim back As String = lic.DecryptText(code)
        Assert.Equal(text, back)
        Assert.Equal("2", back.Substring(0, 1))
        Assert.Equal("20261215", back.Substring(2, 4) & back.Substring(6, 2) & back.Substring(8, 2))
        Assert.Equal("99991231", back.Substring(11, 4) & back.Substring(15, 2) & back.Substring(17, 2))
        Assert.Equal(4, CDbl(back.Substring(20, 6)))
        Assert.Equal(12, CDbl(back.Substring(27, 6)))
        Assert.Equal(lic.SerialNumber(), CLng(back.Substring(34, 10)))
    End Sub

End Class
