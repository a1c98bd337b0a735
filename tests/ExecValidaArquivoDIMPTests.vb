Public Class ExecValidaArquivoDIMPTests

    ' Runs the program as its users do: under Mono, on the display that xvfb-run gives the tests.
    Private Shared Function Executa(ParamArray args() As String) As Tuple(Of Integer, String)
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExecValidaArquivoDIMP.exe")
        Dim info As New Diagnostics.ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
            Dim erros = p.StandardError.ReadToEndAsync()
            Dim saida As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000), "o programa não terminou")
            Return Tuple.Create(p.ExitCode, saida & erros.Result)
        End Using
    End Function

    <Fact>
    Public Sub ValidaArquivoTxtEReportaTempo_RecusaArgumentosErrados()
        Dim arquivo As String = IO.Path.GetTempFileName() & ".txt"
        IO.File.WriteAllText(arquivo, "DIMP")
        Dim ok = Executa(arquivo, "1", arquivo & ".log", "100")
        Assert.Equal(0, ok.Item1)
        Assert.Matches("Tempo transcorrido: \d+ segundos\.", ok.Item2)

        Dim semArgumentos = Executa(arquivo, "1", arquivo & ".log")
        Assert.Equal(1, semArgumentos.Item1)
        Assert.Contains("ERRO: Faltou informar o nome do arquivo DIMP!", semArgumentos.Item2)

        Dim semTxt = Executa(IO.Path.ChangeExtension(arquivo, ".dat"), "1", arquivo & ".log", "100")
        Assert.Equal(1, semTxt.Item1)
        Assert.Contains("ERRO: A extensão do arquivo DIMP deve ser txt!", semTxt.Item2)
    End Sub

End Class
