' Validates the TEF file named as the only argument and prints the XML report.
Module Exemplo

    Sub Main(ByVal args() As String)
        Dim oValidador As New ValidaArquivoTEF.ValidadorTEF
        Console.WriteLine(oValidador.ValidaAquivoTEF(args(0)))
    End Sub

End Module
