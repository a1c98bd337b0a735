Imports ValidaArquivoTEF

' The validator keeps its state in modules, so every TEF test lives in this one class, whose tests
' xunit runs one at a time.
Public Class ValidadorTEFTests

    ''' <summary>
    ''' Both CNPJs stay unchanged wherever a valid record is wanted; tests that alter a digit of one
    ''' expect "Dígito verificador inválido".
    ''' </summary>
    Private Const CNPJ_ADMINISTRADORA As String = "11222333000181"
    Private Const CNPJ_ESTABELECIMENTO As String = "11444777000161"
    Private Const IE_INVALIDA As String = "Dígito verificador inválido. A UF pode não ser compatível com a IE."

    ' Records laid out as in modDec.LoadTR, for the period 2024-01 of an establishment in RS.
    Private Shared ReadOnly R10 As String = "10" & CNPJ_ADMINISTRADORA & Space(14) & "ADMINISTRADORA TESTE".PadRight(33) & "03" &
        "PORTO ALEGRE".PadRight(30) & "RS" & "5133334444" & "20240101" & "20240131" & "2" & "4" & "1"
    Private Shared ReadOnly R11 As String = "11" & "RUA DOS ANDRADAS".PadRight(34) & "00100" & Space(37) & "90000000" &
        "FULANO DE TAL".PadRight(28) & "005133334444"

    ''' <summary>
    ''' Every record built here is 126 characters. In R65, the date occupies positions 31-38, the
    ''' value 59-71, the UF 104-105 and the municipality code 106-112, which are the spans the tests
    ''' overwrite with Troca.
    ''' </summary>
    Private Shared Function R65(ByVal documento As Integer) As String
        Return "65" & CNPJ_ESTABELECIMENTO & Space(14) & "20240115" & documento.ToString("D18") & "1" & "2" & "0000000010000" &
            "01" & "0000000123" & "90000000" & "PDV00001" & Space(4) & "RS" & "4314902" & Space(14)
    End Function

    ''' <summary>
    ''' The credit amount is compared with the sum of the 65 values: one R65 carries 10000, so
    ''' R66(10000) matches it and R66(20000) does not.
    ''' </summary>
    Private Shared Function R66(ByVal credito As Integer) As String
        Return "66" & CNPJ_ESTABELECIMENTO & Space(14) & "202401" & credito.ToString("D18") & New String("0"c, 18) & Space(54)
    End Function

    ''' <summary>
    ''' The last count covers every line of the file, including the 10, 11 and 90 themselves, so
    ''' R90(1, 1, 5) fits five lines.
    ''' </summary>
    Private Shared Function R90(ByVal qtd65 As Integer, ByVal qtd66 As Integer, ByVal total As Integer) As String
        Return "90" & CNPJ_ADMINISTRADORA & Space(14) & "65" & qtd65.ToString("D12") & "66" & qtd66.ToString("D12") & "99" &
            total.ToString("D12") & Space(53) & "1"
    End Function

    ' Writes texto over linha from the 1-based position posicao on.
    Private Shared Function Troca(ByVal linha As String, ByVal posicao As Integer, ByVal texto As String) As String
        ' The length is kept: for example Troca(R65(1), 3, "11444777000162") replaces positions 3
        ' to 16 and leaves the rest in place.
        Return linha.Substring(0, posicao - 1) & texto & linha.Substring(posicao - 1 + texto.Length)
    End Function

    Private Shared Function Grava(ByVal linhas As IEnumerable(Of String)) As String
        Dim caminho As String = IO.Path.GetTempFileName()
        ' Every line, the last included, ends with CRLF; each call creates a fresh temp file that
        ' is not deleted.
        IO.File.WriteAllText(caminho, String.Join(vbCrLf, linhas) & vbCrLf)
        Return caminho
    End Function

    Private Shared Function Valida(ByVal ParamArray linhas() As String) As XDocument
        Return XDocument.Parse(New ValidadorTEF().ValidaAquivoTEF(Grava(linhas)))
    End Function

    Private Shared Function Erros(ByVal doc As XDocument) As IEnumerable(Of XElement)
        Return doc.Root.Elements("Criticas").Elements("Erro")
    End Function

    Private Shared Sub TemRejeicao(ByVal doc As XDocument, ByVal linha As Integer, ByVal tr As String, ByVal texto As String,
                                   Optional ByVal campo As String = Nothing)
        ' Linha is compared as text; without campo the Denominacao element is not examined.
        Assert.Contains(Erros(doc), Function(e) e.Element("Linha").Value = CStr(linha) AndAlso e.Element("TR").Value = tr AndAlso
            e.Element("Erro").Value = texto AndAlso e.Element("TipoErro").Value = "Rejeição" AndAlso
            (campo Is Nothing OrElse e.Element("Campo").Element("Denominacao").Value = campo))
    End Sub

    Private Shared Function Resumo(ByVal doc As XDocument, ByVal tr As String, ByVal qtd As String) As String
        Return doc.Root.Element("Resumo").Element("Registros").Element(tr).Element(qtd).Value
    End Function

    Private Shared Function Parecer(ByVal doc As XDocument) As String
        Return doc.Root.Element("Resumo").Element("ParecerFinal").Element("ArquivoValido").Value
    End Function

    ' One establishment with one 65, its 66 and the 90 that counts them.
    Private Shared Function ValidaCom65(ByVal linha65 As String) As XDocument
        ' R90(1, 1, 5) stays correct because the file always has exactly one 65 and one 66.
        Return Valida(R10, R11, linha65, R66(10000), R90(1, 1, 5))
    End Function

    <Fact>
    Public Sub ArquivoBemFormado_ValidoComContagensPorTipo()
        Dim doc = Valida(R10, R11, R65(1), R66(10000), R90(1, 1, 5))

        Assert.Empty(Erros(doc))
        Assert.Equal(CNPJ_ADMINISTRADORA, doc.Root.Element("DadosArquivo").Element("CNPJ").Value)
        For Each tr In {"TR10", "TR11", "TR65", "TR66", "TR90"}
            Assert.Equal("1", Resumo(doc, tr, "Total"))
            Assert.Equal("1", Resumo(doc, tr, "QtdValidos"))
        Next
        ' TotalTRs sums the five record types.
        Assert.Equal("5", Resumo(doc, "TotalTRs", "QtdValidos"))
        Assert.Equal("0", Parecer(doc))
    End Sub

    <Fact>
    Public Sub Break_InterrompeLeituraDeArquivoGrande()
        ' The 40000 records of 10000 each sum to 400000000 for the 66, and 40000 + 4 = 40004 lines
        ' for the 90, so the file would be valid if it were read to the end.
        Dim linhas As New List(Of String) From {R10, R11}
        For i = 1 To 40000
            linhas.Add(R65(i))
        Next
        linhas.Add(R66(400000000))
        linhas.Add(R90(40000, 1, 40004))
        Dim caminho As String = Grava(linhas)
        Dim oValidador As New ValidadorTEF
        Dim terminou As Boolean = False
        ' ValidaAquivoTEF clears Break before it reads the records, so it is set again until the run ends.
        Dim interruptor As New Threading.Thread(Sub()
                                                    ' Volatile.Read makes sure the loop sees the flag
                                                    ' that the test thread sets after the run.
                                                    Do Until Threading.Volatile.Read(terminou)
                                                        Threading.Thread.Sleep(20)
                                                        oValidador.Break = True
                                                    Loop
                                                End Sub)
        interruptor.Start()
        Dim doc = XDocument.Parse(oValidador.ValidaAquivoTEF(caminho))
        Threading.Volatile.Write(terminou, True)
        interruptor.Join()

        ' An interrupted run still reports the file data but produces no Resumo.
        Assert.NotNull(doc.Root.Element("DadosArquivo"))
        Assert.Null(doc.Root.Element("Resumo"))
    End Sub

    <Fact>
    Public Sub IEdoCabecalho_DigitosPassamLetraRejeita()
        ' R10 and R90 receive the same IE at 17, so the two records keep identical text there.
        Dim comDigitos = Valida(Troca(R10, 17, "12345678901234"), R11, R65(1), R66(10000), Troca(R90(1, 1, 5), 17, "12345678901234"))
        Assert.DoesNotContain(Erros(comDigitos), Function(e) e.Element("Erro").Value = IE_INVALIDA)
        Assert.Equal("0", Parecer(comDigitos))

        Dim comLetra = Valida(Troca(R10, 17, "1234567890123A"), R11, R65(1), R66(10000), Troca(R90(1, 1, 5), 17, "1234567890123A"))
        TemRejeicao(comLetra, 1, "10", IE_INVALIDA, "IE")
    End Sub

    <Fact>
    Public Sub PreValida_ErroNosCabecalhosOuNaTerceiraLinhaEncerra()
        ' The check digit of the CNPJ is changed and a space is put inside the ten-digit field at
        ' 98; both header errors appear together with the general one.
        Dim cabecalho = Valida(Troca(Troca(R10, 3, "11222333000182"), 98, "51333 4444"), R11, R65(1), R66(10000), R90(1, 1, 5))
        TemRejeicao(cabecalho, 1, "10", "Dígito verificador inválido", "CNPJ/MF")
        TemRejeicao(cabecalho, 1, "10", "Campo numérico deve ser preenchido alinhado a direita e com zeros a esquerda.", "Fax")
        TemRejeicao(cabecalho, 1, "10", "Registro Tipo 10 e/ou Tipo 11 com problema")
        Assert.Equal("1", Resumo(cabecalho, "TR10", "QtdRejeitados"))
        ' A zero TR65 total shows that reading stopped before the 65.
        Assert.Equal("0", Resumo(cabecalho, "TR65", "Total"))

        TemRejeicao(ValidaCom65(Troca(R65(1), 104, "XX")), 3, "65", "Primeiro registro tipo 65 com UF inválida")

        ' The file has no 65, so the 66 sits in third place.
        TemRejeicao(Valida(R10, R11, R66(0), R90(0, 1, 4)), 3, "65", "O terceiro registro do arquivo deve ser TR65 ou TR90")
    End Sub

    <Fact>
    Public Sub Registro65_RejeitaCamposEOrdem()
        TemRejeicao(ValidaCom65(Troca(R65(1), 106, "4399999")), 3, "65", "Conteúdo fora do domínio", "Municipio IBGE")
        TemRejeicao(ValidaCom65(Troca(R65(1), 3, "11444777000162")), 3, "65", "Dígito verificador inválido", "CNPJ/CPF")
        ' The date moves outside the period that the 10 declares.
        TemRejeicao(ValidaCom65(Troca(R65(1), 31, "20240215")), 3, "65",
                    "Não esta contida no período informado no registro tipo 10", "Data da Operação")
        ' The dot makes the thirteen-character value non-numeric.
        TemRejeicao(ValidaCom65(Troca(R65(1), 59, "000000010.000")), 3, "65",
                    "Conteúdo não é compatível com formato do campo", "Valor da Operação")

        ' The second 65 carries another CNPJ; its sum of 20000 still matches the 66, so only the
        ' order check fires on the fourth record.
        Dim foraDeOrdem = Valida(R10, R11, R65(1), Troca(R65(2), 3, "00000000000191"), R66(20000), R90(2, 1, 6))
        TemRejeicao(foraDeOrdem, 4, "65", "Registro 65 fora de ordem. CNPJ/CPF ou IE diferente do registro 65 anterior")

        ' A non-numeric period ends the read through its exception; the file must be closed all the same.
        Dim semPeriodo As String = Grava({R10, R11, Troca(R65(1), 31, "2024AB15"), R66(10000), R90(1, 1, 5)})
        Assert.NotNull(XDocument.Parse(New ValidadorTEF().ValidaAquivoTEF(semPeriodo)).Root.Element("LOG_ERROS"))
        ' Opening with FileShare.None throws if the validator still holds the file open.
        IO.File.Open(semPeriodo, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Dispose()
    End Sub

    <Fact>
    Public Sub Registro66_ConfereSomaPeriodoEDuplicidade()
        TemRejeicao(Valida(R10, R11, R65(1), R66(20000), R90(1, 1, 5)), 4, "66",
                    "Valor não confere com soma dos registros do tipo 65", "Montante de Cartão de Crédito")
        ' The missing 66 is reported against the 90, which is the fourth record.
        TemRejeicao(Valida(R10, R11, R65(1), R90(1, 0, 4)), 4, "90", "Registro tipo 66 não encontrado para o período 202401")
        ' The second, identical 66 is the one flagged; the 90 counts both.
        TemRejeicao(Valida(R10, R11, R65(1), R66(10000), R66(10000), R90(1, 2, 6)), 5, "66", "Registro com conteúdo duplicado")
    End Sub

    <Fact>
    Public Sub Registro90_ConfereContagensPosicaoEPresenca()
        ' The 90 claims 2, 2 and 9 where the file has 1, 1 and 5, so all three counts are
        ' rejected.
        Dim contagens = Valida(R10, R11, R65(1), R66(10000), R90(2, 2, 9))
        TemRejeicao(contagens, 5, "90", "Não corresponde à quantidade de registros tipo 65 lidos", "Total de Registros 65")
        TemRejeicao(contagens, 5, "90", "Não corresponde à quantidade de registros tipo 66 lidos", "Total de Registros 66")
        TemRejeicao(contagens, 5, "90", "Não corresponde à quantidade de registros encontrados no arquivo", "Total de Registros")

        ' The total of 6 counts the extra line, so the rejection concerns position and not the
        ' count.
        TemRejeicao(Valida(R10, R11, R65(1), R66(10000), R90(1, 1, 6), ";fim"), 5, "90",
                    "O Registro 90 deve ser o último registro do arquivo")
        ' Without a 90 the rejection carries an empty TR and the number of the last record.
        TemRejeicao(Valida(R10, R11, R65(1), R66(10000)), 4, "", "Registro do tipo 90 não encontrado")
    End Sub

    <Fact>
    Public Sub ArquivoInexistente_DevolveLogDeErros()
        ' A new Guid makes a path that does not exist.
        Dim caminho As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        Dim doc = XDocument.Parse(New ValidadorTEF().ValidaAquivoTEF(caminho))
        Assert.Contains(doc.Root.Element("LOG_ERROS").Elements("ERRO_MENSAGEM"), Function(e) e.Value.Contains(caminho))
        Assert.Null(doc.Root.Element("Resumo"))
    End Sub

    <Fact>
    Public Sub Resumo_LinhaComVariosErrosContaUmaVez()
        ' Two fields of one 65 are spoiled, at 84 and at 92, while the value stays 10000, so the
        ' 66 with 20000 still matches the sum.
        Dim doisErros = Troca(Troca(R65(1), 84, "00000000"), 92, " PDV0001")
        Dim doc = Valida(R10, R11, doisErros, R65(2), R66(20000), R90(2, 1, 6))

        ' The same record yields two errors but is counted as one rejected record.
        Assert.Equal(2, Erros(doc).Count(Function(e) e.Element("Linha").Value = "3"))
        Assert.Equal("2", Resumo(doc, "TR65", "Total"))
        Assert.Equal("1", Resumo(doc, "TR65", "QtdRejeitados"))
        Assert.Equal("1", Resumo(doc, "TR65", "QtdValidos"))
        Assert.Equal("1", Resumo(doc, "TotalTRs", "QtdRejeitados"))
        Assert.Equal("2", Parecer(doc))
    End Sub

End Class
