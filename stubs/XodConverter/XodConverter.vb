' Stand-in for the XodConverter command-line converter, which can't be had here. It takes the
' options that iConv's presets pass and hands the real encoding on to ffmpeg (on PATH).
Module XodConverter

    Function Main(ByVal args As String()) As Integer
        Dim options As New Dictionary(Of String, String)
        For i As Integer = 0 To args.Length - 1 Step 2
            If i + 1 = args.Length OrElse Array.IndexOf({"-i", "-o", "-f", "-X", "-e", "-q", "-E", "-R", "-B", "-v"}, args(i)) < 0 Then
                Console.Error.WriteLine("XodConverter: unknown option or missing value: " & args(i))
                Return 2
            End If
            options(args(i)) = args(i + 1)
        Next

        ' -v 0 keeps ffmpeg quiet but for errors.
        Dim ffmpeg As New List(Of String) From {"-y", "-nostdin", "-loglevel", If(Find(options, "-v", "0") = "0", "error", "info"), "-i", Find(options, "-i", "")}
        ' Scaled down to at most -X wide, never up, to even sizes as H.264 needs.
        If options.ContainsKey("-X") Then ffmpeg.AddRange({"-vf", "scale=trunc(min(" & options("-X") & "\,iw)/2)*2:-2"})
        Select Case Find(options, "-e", "ffmpeg")
            Case "ffmpeg" : ffmpeg.AddRange({"-c:v", "mpeg4"})
                If options.ContainsKey("-q") Then ffmpeg.AddRange({"-q:v", options("-q")})
            Case "x264" : ffmpeg.AddRange({"-c:v", "libx264", "-pix_fmt", "yuv420p"})
                If options.ContainsKey("-q") Then ffmpeg.AddRange({"-crf", options("-q")})
            Case Else
                Console.Error.WriteLine("XodConverter: unknown video encoder: " & options("-e"))
                Return 2
        End Select
        If Find(options, "-E", "faac") <> "faac" Then
            Console.Error.WriteLine("XodConverter: unknown audio encoder: " & options("-E"))
            Return 2
        End If
        ffmpeg.AddRange({"-c:a", "aac"})
        ' -R is in kHz and -B in kbit/s.
        If options.ContainsKey("-R") Then ffmpeg.AddRange({"-ar", CStr(CInt(Val(options("-R")) * 1000))})
        If options.ContainsKey("-B") Then ffmpeg.AddRange({"-b:a", options("-B") & "k"})
        ffmpeg.AddRange({"-f", Find(options, "-f", "mp4"), Find(options, "-o", "")})

        Dim info As New Diagnostics.ProcessStartInfo("ffmpeg", String.Join(" ", ffmpeg.ConvertAll(Function(a) """" & a & """"))) With {.UseShellExecute = False}
        Dim run As Diagnostics.Process = Diagnostics.Process.Start(info)
        run.WaitForExit()
        If run.ExitCode <> 0 Then Console.Error.WriteLine("XodConverter: ffmpeg failed with exit code " & run.ExitCode)
        Return run.ExitCode
    End Function

    Private Function Find(ByVal options As Dictionary(Of String, String), ByVal key As String, ByVal fallback As String) As String
        Return If(options.ContainsKey(key), options(key), fallback)
    End Function

End Module
