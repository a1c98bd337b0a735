''' <summary>
''' Checks the built program end to end by starting it under mono as a child process and asserting
''' on its exit code and console text. Executa quotes each argument, reads standard output and
''' standard error together and waits at most 60 seconds, so one helper serves every case. A single
''' test runs it four times: with good arguments, with one argument fewer, with a path whose
''' extension is not txt, and from a folder that holds only the executable.
''' </summary>
Public Class ExecValidaArquivoDIMPTests

    ' Runs the program as its users do: under Mono, on the display that xvfb-run gives the tests.
    Private Shared Function Executa(ByVal pasta As String, ParamArray args() As String) As Tuple(Of Integer, String)
        ' The executable is looked up in the given folder, so a caller can point it at a copy
        ' placed apart from its libraries.
        Dim exe As String = IO.Path.Combine(pasta, "ExecValidaArquivoDIMP.exe")
        ' Each argument is wrapped in double quotes so that a temp path containing spaces still
        ' reaches the program as one argument.
        Dim info As New Diagnostics.ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
            ' Both streams start draining before the wait; if the child filled an unread pipe it
            ' would block and WaitForExit would only time out.
            Dim erros = p.StandardError.ReadToEndAsync()
            Dim saida = p.StandardOutput.ReadToEndAsync()
            Dim terminou As Boolean = p.WaitForExit(60000)
            ' A process still running after 60 seconds is killed so it does not outlive the test,
            ' and the assert below then fails it.
            If Not terminou Then p.Kill()
            Assert.True(terminou, "o programa não terminou")
            ' Output and error text are joined, so the assertions find a message whichever stream
            ' carried it.
            Return Tuple.Create(p.ExitCode, saida.Result & erros.Result)
        End Using
    End Function

    <Fact>
    Public Sub ValidaArquivoTxtEReportaTempo_RecusaArgumentosErrados()
        ' Adding ".txt" yields a new path beside the empty temp file, and WriteAllText creates it.
        Dim arquivo As String = IO.Path.GetTempFileName() & ".txt"
        IO.File.WriteAllText(arquivo, "DIMP")
        Dim ok = Executa(AppDomain.CurrentDomain.BaseDirectory, arquivo, "1", arquivo & ".log", "100")
        Assert.Equal(0, ok.Item1)
        Assert.Matches("Tempo transcorrido: \d+ segundos\.", ok.Item2)

        Dim semArgumentos = Executa(AppDomain.CurrentDomain.BaseDirectory, arquivo, "1", arquivo & ".log")
        Assert.Equal(1, semArgumentos.Item1)
        Assert.Contains("ERRO: Faltou informar o nome do arquivo DIMP!", semArgumentos.Item2)

        ' Only the extension changes, so this run stops at the extension check.
        Dim semTxt = Executa(AppDomain.CurrentDomain.BaseDirectory, IO.Path.ChangeExtension(arquivo, ".dat"), "1", arquivo & ".log", "100")
        Assert.Equal(1, semTxt.Item1)
        Assert.Contains("ERRO: A extensão do arquivo DIMP deve ser txt!", semTxt.Item2)

        ' Without the native validator beside it the call throws; the counter must stop all the same, or the program never ends.
        Dim semBiblioteca As String = IO.Directory.CreateDirectory(IO.Path.ChangeExtension(arquivo, ".dir")).FullName
        ' Only the executable is copied, so the native validator is absent from this folder.
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExecValidaArquivoDIMP.exe"), IO.Path.Combine(semBiblioteca, "ExecValidaArquivoDIMP.exe"))
        Dim semValidador = Executa(semBiblioteca, arquivo, "1", arquivo & ".log", "100")
        Assert.Contains("DllNotFoundException", semValidador.Item2)
        Assert.DoesNotContain("Tempo transcorrido", semValidador.Item2)
    End Sub

End Class
