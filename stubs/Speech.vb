' Stand-in for the Windows speech engine (System.Speech.Synthesis), which Mono lacks: espeak-ng
' speaks the text in a process of its own. Only the members that the program calls are here.
Namespace Global.System.Speech.Synthesis

    Public Class SpeechSynthesizer
        ' The one voice, espeak-ng's en-us, stands for this Windows voice.
        Private Const Voz As String = "Microsoft Helen Desktop"

        ' From -10 to 10, as the Windows engine takes it; 0 is espeak-ng's own speed.
        Public Property Rate As Integer

        Public Sub SelectVoice(ByVal nombre As String)
            If nombre <> Voz Then
                Throw New ArgumentException("No voice named " & nombre & " is installed.", "name")
            End If
        End Sub

        ''' <summary>
        ''' Returns at once, while espeak-ng speaks at 85 to 265 words a minute.
        ''' </summary>
        Public Function SpeakAsync(ByVal texto As String) As Prompt
            Dim inicio As New ProcessStartInfo("espeak-ng", "-v en-us -s " & (175 + 9 * Rate) & " --stdin") With {.UseShellExecute = False, .RedirectStandardInput = True}
            Using espeak As Process = Process.Start(inicio)
                espeak.StandardInput.Write(texto)
                espeak.StandardInput.Close()
            End Using
            Return New Prompt()
        End Function
    End Class

    Public Class Prompt
    End Class
End Namespace
