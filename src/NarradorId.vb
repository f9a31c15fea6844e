' Speaks a given string aloud with one named desktop voice. If synthesis throws, it offers to run
' an executable from the program folder and then start a second one. The resp flag is shared
' between the polling loop and the Exited handler, and either of them can end the wait.
Imports System.Speech.Synthesis

Public Class NarradorId
    Dim resp As Boolean
    Dim id As String = ""

    Public Sub New(ByVal _id As String)
        id = _id
    End Sub
    Public Sub Reproducir()
        Try
            ' An empty id skips speech entirely. SpeakAsync returns at once, so the Catch mainly
            ' sees failures from creating the synthesizer or from SelectVoice, such as the named
            ' voice not being installed.
            If id.Length > 0 Then

                Dim synthesizer As New SpeechSynthesizer()
                synthesizer.SelectVoice("Microsoft Helen Desktop")
                synthesizer.Rate = 0
                synthesizer.SpeakAsync(id)
            End If

        Catch ex As Exception
            Dim rsp As MsgBoxResult = MsgBox("No existe la voz. ¿Desea Instalarla?", MsgBoxStyle.YesNo, "Instalación de Voz")
            If rsp = vbYes Then
                If System.IO.File.Exists(Application.StartupPath & "\mspch.exe") Then
                    Try
                        Dim p As New Process()
                        p.StartInfo.FileName = Application.StartupPath & "\mspch.exe"
                        AddHandler p.Exited, AddressOf myprocess_Exited
                        p.Start()
                        resp = True
                        ' This loop blocks the calling thread, checking every 10 ms, until the
                        ' first process has exited; only then is the second executable looked for
                        ' and started.
                        While resp
                            p.Refresh()
                            System.Threading.Thread.Sleep(10)
                            If p.HasExited Then
                                resp = False
                            End If
                        End While
                        If System.IO.File.Exists(Application.StartupPath & "\mscht.exe") Then
                            Process.Start(Application.StartupPath & "\mscht.exe")
                        End If
                    Catch exx As Exception
                        MsgBox(exx.Message)
                    End Try
                End If
            End If

        End Try
    End Sub
    Private Sub myprocess_Exited(ByVal sender As Object, ByVal e As EventArgs)
        resp = False
    End Sub

End Class
