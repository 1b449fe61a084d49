Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' Helpers shared by the viewer, the ticker and the folder synchronization.
''' </summary>
Public Module modFunctions

    Private _AdvancedLogging As Integer = -1

    ''' <summary>
    ''' The verbose-logging switch: the config-file key AdvancedLogging set to "1". It is read once,
    ''' because every config read sleeps, and this is asked on the playback paths.
    ''' </summary>
    Public Function AdvancedLogging() As Boolean
        If _AdvancedLogging = -1 Then
            If _configfile Is Nothing Then Return False
            Try
                _AdvancedLogging = 0
                If myLogging.GetConfigFileSetting(_configfile, "AdvancedLogging") = "1" Then _AdvancedLogging = 1
            Catch ex As Exception
                _AdvancedLogging = 0
            End Try
        End If
        Return _AdvancedLogging = 1
    End Function

    ''' <summary>
    ''' CRLF is replaced first so it becomes one space, not two. Nothing is returned unchanged.
    ''' </summary>
    Public Function OneLineText(ByVal s As String) As String
        If s IsNot Nothing Then
            s = s.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " ")
        End If
        Return s
    End Function

    ''' <summary>
    ''' Expands placeholders of the form ={VAR NOW format}=, as the scheduler's ticker preview does:
    ''' ={VAR NOW dd MMM}= becomes the current day and abbreviated month. The = delimiters drop out;
    ''' every other = stays.
    ''' Any exception returns the input unchanged.
    ''' </summary>
    Public Function GetFixedTickerText(ByVal s As String) As String
        Try
            If s.Contains("={VAR ") Then
                Dim t() As String = s.Split("="c)
                Dim isVar(t.Length - 1) As Boolean
                For I As Integer = 0 To t.Length - 1
                    If t(I).StartsWith("{VAR ") Then
                        Dim u As Integer = t(I).IndexOf("}")
                        If u >= 0 Then
                            Dim v As String = t(I).Substring(0, u + 1)
                            Dim w() As String = v.Split(" "c)
                            ' Tokens after the format start are rejoined, so a format may contain
                            ' spaces.
                            For J As Integer = 3 To w.Length - 1
                                w(2) &= " " & w(J)
                            Next
                            If w.Length >= 3 AndAlso w(0) = "{VAR" AndAlso w(1) = "NOW" Then
                                t(I) = t(I).Replace(v, Now.ToString(w(2).Substring(0, w(2).Length - 1)))
                                isVar(I) = True
                            End If
                        End If
                    End If
                Next
                Dim result As String = t(0)
                For I As Integer = 1 To t.Length - 1
                    If Not isVar(I) AndAlso Not isVar(I - 1) Then result &= "="
                    result &= t(I)
                Next
                Return result
            End If
            Return s
        Catch ex As Exception
            Return s
        End Try
    End Function

    ''' <summary>
    ''' Shrinks a downloaded image in place to the size of the whole desktop, the largest area the
    ''' viewer can show, keeping its aspect ratio and file format. Smaller images are left as they
    ''' are. Callers set the file times again afterwards.
    ''' </summary>
    Public Sub MininizeImageSize(ByVal FileName As String)
        Dim area As Rectangle = SystemInformation.VirtualScreen
        Dim shrunk As Bitmap
        Dim format As ImageFormat
        Using ms As New IO.MemoryStream(IO.File.ReadAllBytes(FileName)), img As Image = Image.FromStream(ms)
            If img.Width <= area.Width AndAlso img.Height <= area.Height Then Exit Sub
            Dim scale As Double = Math.Min(area.Width / img.Width, area.Height / img.Height)
            shrunk = New Bitmap(Math.Max(1, CInt(img.Width * scale)), Math.Max(1, CInt(img.Height * scale)))
            Using g As Graphics = Graphics.FromImage(shrunk)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.DrawImage(img, 0, 0, shrunk.Width, shrunk.Height)
            End Using
            format = img.RawFormat
            If format.Equals(ImageFormat.MemoryBmp) Then format = ImageFormat.Png
        End Using
        Using shrunk
            shrunk.Save(FileName, format)
        End Using
    End Sub

End Module
