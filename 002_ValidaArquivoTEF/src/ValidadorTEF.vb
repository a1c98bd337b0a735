' Validates a fixed-width text file whose lines are typed by their first two characters (10, 11,
' 65, 66, 90), each 126 characters long, and returns an XML report as a string. ValidaAquivoTEF
' opens the report writer and loads the shared tables. It then passes the path through
' IniciarValidacao to ArquivoValido, which runs PreValida over the first three lines and then
' ValidaRegs over every line. Each failed check goes through AddErr into the shared pErro list.
' LoadErr writes that list as Criticas, CalculaResumo turns it into per-type line counts, and
' MontaResultado writes those counts and the verdict. All of these write into the one xwResultado
' writer, so report elements appear in call order and the root must be closed last.
Imports System.IO
Imports System.Text
Imports System.Xml

Public Class ValidadorTEF
    ''' <summary>
    ''' Class name passed to RegistraErro by the Catch blocks, so logged failures can be traced to
    ''' this class.
    ''' </summary>
    Private Const sNomeClasse As String = "ValidadorTEF"
    ''' <summary>
    ''' Buffer behind the report writer. ValidaAquivoTEF returns its text only after
    ''' subFinalizaXMLResultado has closed the root and flushed.
    ''' </summary>
    Dim sbResultado As StringBuilder
    ''' <summary>
    ''' Single writer shared by PreValida, LoadErr, MontaResultado and the Catch in ValidaAquivoTEF.
    ''' Elements come out in the order those calls run, so DadosDLL and DadosArquivo precede
    ''' Criticas, which precedes Resumo.
    ''' </summary>
    Dim xwResultado As XmlWriter
    ''' <summary>
    ''' Stop flag. The ValidaRegs loop reads it before each line and ArquivoValido reads it
    ''' afterwards. When it is raised, no summary is written and the file is reported invalid.
    ''' </summary>
    Dim mbBreak As Boolean
    Private arr_lMunIbge() As Integer

    ''' <summary>
    ''' Entry point: builds a fresh report for the given path and returns it as XML text, whether
    ''' validation succeeds or fails. The writers are created before the tables are loaded so that a
    ''' failure in any later step can still be written into the report. The path travels ByRef down
    ''' the chain, but no shown step reassigns it.
    ''' </summary>
    Public Function ValidaAquivoTEF(ByRef strArquivoTEF As String) As String

        Try
            Call subInicializaXMLResultado()
            Call subInicializaXMLErros()

            ' LoadTR, LoadDomains and LoadErrTable fill the field, domain and message tables that
            ' ValidaLinha, CheckDomain and LoadErr index by number. They are called on every
            ' validation, before any record is read.
            LoadTR()
            LoadDomains()
            LoadErrTable()
            pErro = Nothing
            ErrorsCount = 0
            ' The error list is sized to indexes 0 to 175000. AddErr grows it by the same step
            ' when its counter reaches a multiple of 175000.
            ReDim pErro(175000)
            ' Caps the number of Erro elements LoadErr writes at 3000. LoadErr applies the cap
            ' only while this value is above zero.
            glNumCriticas = 3000

            'valida o arquivo de TEF pelo layout das administradoras
            IniciarValidacao(strArquivoTEF)

            Call subFinalizaXMLErros()

        Catch ex As Exception
            ' On any failure the error log is closed first so its buffer can be parsed. Each child
            ' element of its root is then copied into the report as an ERRO_MENSAGEM under
            ' LOG_ERROS. Anything already written to the report, such as DadosArquivo, stays in
            ' place ahead of LOG_ERROS.
            Call subFinalizaXMLErros()
            Dim xDoc As New XmlDocument
            xDoc.LoadXml(sbErro.ToString)

            xwResultado.WriteStartElement("LOG_ERROS")
            For Each noErro As XmlNode In xDoc.DocumentElement.SelectNodes("*")
                xwResultado.WriteElementString("ERRO_MENSAGEM", noErro.InnerXml)

            Next
            xwResultado.WriteEndElement()


        End Try
        ' Runs on both the normal and the failure path. It closes the TEF root and flushes;
        ' without it, sbResultado may hold only part of the document.
        Call subFinalizaXMLResultado()

        Return sbResultado.ToString()
    End Function

    ''' <summary>
    ''' Lets a caller stop a running validation. The read loop in ValidaRegs calls DoEvents on each
    ''' line, so an event handler can assign this property mid-run. Assigning any value raises the
    ''' flag, and ArquivoValido lowers it again just before the full read begins.
    ''' </summary>
    Public Property Break() As Boolean
        Get
            Return mbBreak
        End Get
        Set(ByVal Value As Boolean)
            mbBreak = True
        End Set
    End Property

    ''' <summary>
    ''' Creates a new StringBuilder and writer on each call, so a previous report is discarded. It
    ''' opens the TEF root element, which subFinalizaXMLResultado later closes. Indentation puts
    ''' each element on its own line in the returned text.
    ''' </summary>
    Private Sub subInicializaXMLResultado()
        Dim oSetXML As New XmlWriterSettings

        oSetXML.Indent = True
        oSetXML.NewLineOnAttributes = True


        oSetXML.Encoding = System.Text.Encoding.UTF8
        sbResultado = New StringBuilder()
        xwResultado = XmlWriter.Create(sbResultado, oSetXML)

        xwResultado.WriteStartDocument()

        xwResultado.WriteStartElement("TEF")
    End Sub

    ''' <summary>
    ''' Must be the last write. It closes TEF, ends the document and pushes buffered output into
    ''' sbResultado. WriteEndDocument also closes any element still left open when a failure
    ''' interrupted a write.
    ''' </summary>
    Private Sub subFinalizaXMLResultado()
        xwResultado.WriteEndElement()
        xwResultado.WriteEndDocument()
        xwResultado.Flush()
    End Sub

    ''' <summary>
    ''' Clears the global gbValidandoArq and runs the layout validation. The Boolean result is
    ''' discarded because the verdict has already been written into the report.
    ''' </summary>
    Private Sub IniciarValidacao(ByRef pArquivoTEF As String)
        Try
            gbValidandoArq = False
            Call ArquivoValido(pArquivoTEF) 'valida pelo Layout, ate ficar ok
        Catch ex As Exception
            ' Most Catch blocks in this class follow this pattern. They log through RegistraErro
            ' with the class name, method name and a context string, then throw a new
            ' ApplicationException built from the message and the caught exception's
            ' InnerException. Failures therefore surface in the Catch of ValidaAquivoTEF.
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when PreValida passes, the full read was not stopped, and GetRejSum is
    ''' zero. The summaries and counters are reset first because MontaResultado and the 90-record
    ''' count checks treat them as totals for this file alone.
    ''' </summary>
    Private Function ArquivoValido(ByRef sArqPath As String) As Boolean
        Try

            ArquivoValido = False

            ' ValidaRegs increments the Total fields as lines are read and AcumulaTR increments
            ' Adv and Rej, so all three start at zero for each file.
            oSummTR10.Total = 0
            oSummTR10.Adv = 0
            oSummTR10.Rej = 0

            oSummTR11.Total = 0
            oSummTR11.Adv = 0
            oSummTR11.Rej = 0

            oSummTR65.Total = 0
            oSummTR65.Adv = 0
            oSummTR65.Rej = 0

            oSummTR66.Total = 0
            oSummTR66.Adv = 0
            oSummTR66.Rej = 0

            oSummTR90.Total = 0
            oSummTR90.Adv = 0
            oSummTR90.Rej = 0


            ' mCountRej also drives the 30000 rejection limit in AddErr and ValidaRegs, so it must
            ' be cleared per file.
            mCountRej = 0
            mCountAdv = 0

            ' PreValida opens the file through this path, so it must be set before that call.
            oFile.PathName = sArqPath

            'faz uma pre-validacao, antes de validar todo o arquivo
            ArquivoValido = PreValida()

            ' When PreValida fails it has usually written its own Criticas and Resumo already. The
            ' exception is a first or second line with the wrong type or length: there only the
            ' error is recorded, and the report ends without a Resumo.
            If ArquivoValido Then
                'start reading all the records
                mbBreak = False
                ' The error list and its count are reset so the full pass starts empty. The row
                ' count is taken before reading because ValidaRegs requires the 90 record on the
                ' last line and compares its total-lines field with this number.
                ReDim pErro(175000)
                ErrorsCount = 0
                oFile.RowsCount = TextFileRowCountFSO(sArqPath)

                Dim oStartTime As System.DateTime
                oStartTime = Now

                If Not mbBreak Then
                    ValidaRegs(sArqPath)


                    If Not mbBreak Then
                        ' Criticas and the per-type Adv/Rej counts are produced only when at least
                        ' one rejection exists. With none, MontaResultado reports every counted
                        ' line as valid.
                        If GetRejSum() > 0 Then
                            Call LoadErr()
                            Call CalculaResumo()

                        End If

                        ' Runs whenever the read was not stopped, so a stopped run writes neither
                        ' Resumo nor ParecerFinal.
                        Call MontaResultado()

                    End If

                End If


                ' A stopped read makes the file invalid even if no rejection was recorded.
                If ((GetRejSum() > 0) Or mbBreak) Then
                    ArquivoValido = False
                End If
            End If

        Catch ex As Exception
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "sArqPath=" & sArqPath, Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

        Return ArquivoValido
    End Function
    ''' <summary>
    ''' Moves an existing file aside instead of overwriting it. The new name is GetBaseName of the
    ''' path plus .OLD and the first counter, from 1, that does not yet exist in the same folder.
    ''' For a base name arq with arq.OLD1 already present, the loop tries arq.OLD2 and moves the
    ''' file there. Nothing happens when the path does not exist.
    ''' </summary>
    Private Sub RenomearArqExistentes(ByVal sPathArq As String)
        Try
            Dim iSufix As Short
            Dim sNewPath As String
            iSufix = 1
            If moFso.FileExists(sPathArq) Then
                sNewPath = moFso.BuildPath(moFso.GetParentFolderName(sPathArq), moFso.GetBaseName(sPathArq) & ".OLD" & CStr(iSufix))
                Do While moFso.FileExists(sNewPath)
                    iSufix = iSufix + 1
                    sNewPath = moFso.BuildPath(moFso.GetParentFolderName(sPathArq), moFso.GetBaseName(sPathArq) & ".OLD" & CStr(iSufix))
                Loop
                moFso.MoveFile(sPathArq, sNewPath)
            End If
        Catch ex As Exception
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "sPathArq=" & sPathArq, Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the file line by line and checks each record against the layout, the last accepted
    ''' line and the header, recording findings through AddErr. It keeps a per-period credit/debit
    ''' accumulator in oAcumPeriodo for the current 14-character key at position 3. 66 lines check
    ''' that accumulator through GetSum, and CheckSum audits it whenever the key changes or the
    ''' trailer arrives. The counter n counts every physical line, so error line numbers match the
    ''' file and the trailer's position can be compared with oFile.RowsCount.
    ''' </summary>
    Private Sub ValidaRegs(ByVal pFilePath As String)
        Dim n As Integer
        Dim Texto As String
        Dim bEndRead As Boolean
        Dim sRow As String = ""
        Dim sLastRow As String = ""
        Dim sLinha As String
        Dim file As Short
        Dim oDtIniCheck As System.DateTime
        Dim oDtFimCheck As System.DateTime
        Dim oDtTemp As System.DateTime
        Dim sTR65Valor As String
        Dim s As Double
        Dim bRejeicao As Boolean
        Dim iAcumPeriodoIdx As Short

        ' The municipal code table is initialised once per run. ValidaMunIbge then checks each
        ' nonzero 7-character code at position 106 of a 65 line against it.
        Dim oMunIbge As New MunIbge
        Dim iMunIbge As Integer

        oMunIbge.Initialize()

        Try


            ' FreeFile picks an unused handle number. That handle must be released by FileClose on
            ' both the normal path and the failure path, as done below and in the Catch.
            file = FreeFile()
            Call FileOpen(file, pFilePath, OpenMode.Input, OpenAccess.Read)
            'faz a leitura do arquivo
            n = 0
            ' Starts the accumulator with one zeroed slot at index 0. iAcumPeriodoIdx, zero by
            ' default, points to that slot until the first period change.
            ReDim oAcumPeriodo(0)
            sRow = ""
            ' The loop ends at end of file, when the Break flag is raised, or once more than 30000
            ' rejections have been counted (checked after ProxReg). DoEvents lets event handlers
            ' run between lines.
            Do While Not EOF(file) And Not mbBreak
                System.Windows.Forms.Application.DoEvents()
                n = n + 1
                sLinha = LineInput(file)

                ' Lines starting with a semicolon are skipped without touching sLastRow. They are
                ' still counted in n, so error line numbers stay aligned with the physical file.
                If Left(sLinha, 1) = ";" Then
                    GoTo ProxReg

                End If

                sRow = sLinha

                Texto = Left(sRow, 2)

                ' A non-numeric type code is rejected, and the line then falls straight through to
                ' ProxReg, so it never becomes sLastRow.
                If Not IsNumeric(Texto) Then
                    'Coloca o erro na colecao

                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 63, Texto, sRow)


                Else


                    ' A line identical to the last accepted one is a duplicate. For type 65, a
                    ' warning is recorded (AddErr drops warnings) and the line is still processed.
                    ' Any other type is rejected, counted in its type's total so the trailer
                    ' counts still include it, and skipped. Because sLastRow stays the same, a
                    ' third identical copy is caught the same way.
                    If sLastRow = sRow And CDbl(Texto) = 65 Then
                        Call AddErr(n, 0, ERR_TYPE.Advertencia, 42, Texto, sRow)

                        '-----------------------------------------------------------------
                    ElseIf sLastRow = sRow Then
                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 42, Texto, sRow)
                        Select Case Texto
                            Case "10"
                                Inc(oSummTR10.Total, 1)
                            Case "11"
                                Inc(oSummTR11.Total, 1)

                            Case "65"
                                Inc(oSummTR65.Total, 1)

                            Case "66"
                                Inc(oSummTR66.Total, 1)

                            Case "90"
                                Inc(oSummTR90.Total, 1)

                        End Select
                        GoTo ProxReg
                        '----------------------------------------------------------------
                    End If

                    ' bRejeicao marks a line as out of order or otherwise unusable as the
                    ' comparison base. When it stays False, the line becomes sLastRow at the end
                    ' of this iteration.
                    bRejeicao = False
                    Select Case Texto


                        '================================================================
                        ' Header
                        '================================================================
                        Case "10"
                            ' The header is counted before any check, so a second well-formed 10
                            ' line is caught even when the first one failed its length check. Only
                            ' the first 10 line, and only when it is 126 long, sets the bounds
                            ' oDtIniCheck and oDtFimCheck that later 65 dates are compared with.
                            Inc(oSummTR10.Total, 1)
                            If Len(sRow) <> 126 Then
                                'Reg tam 1
                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 1, "10", sRow)


                            ElseIf oSummTR10.Total > 1 Then
                                'Reg ja processado 2
                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 2, "10", sRow)

                            Else
                                'Data Inicial

                                oDtIniCheck = MatchDate(Mid(sRow, 108, 8), "YYYYMMDD")
                                oDtFimCheck = MatchDate(Mid(sRow, 116, 8), "YYYYMMDD")


                                ' The period must cover whole months. The start must be day 1 and
                                ' the end the last day of its month, as computed by
                                ' LastDayOfMonth. Neither date may be after today, and the start
                                ' may not follow the end. Failures on the start are reported on
                                ' field 9, failures on the end on field 10.
                                If oDtIniCheck.Day <> 1 Then
                                    'data inicial invalida 3
                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 3, "10", sRow, 9)

                                End If

                                If oDtIniCheck > Today Then
                                    'data maior que a data atual 4
                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 4, "10", sRow, 9)

                                End If


                                'Data Final

                                If oDtFimCheck.Day <> LastDayOfMonth(oDtFimCheck) Then
                                    'data final invalida 5
                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 5, "10", sRow, 10)

                                End If


                                If oDtFimCheck > Today Then
                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 4, "10", sRow, 10)

                                End If

                                If oDtIniCheck > oDtFimCheck Then
                                    'data inicio > data fim 6
                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 6, "10", sRow, 10)

                                End If

                                ' A blank IE is only a warning. A filled IE is rejected when
                                ' CheckIE returns 1 for the header's UF or when its numeric value
                                ' is zero.
                                If Trim(oTR10.IE) <> "" Then
                                    If CheckIE(Trim(oTR10.IE), oTR10.UF) = 1 Or Val(oTR10.IE) = 0 Then
                                        'inscris estadual invalida 7
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 7, "10", sRow, 3)

                                    End If
                                Else
                                    'inscris estadual nao informada 17
                                    Call AddErr(n, 0, ERR_TYPE.Advertencia, 17, "10", sRow, 3)

                                End If

                            End If

                            '================================================================
                            'Header do contribuinte
                            '================================================================
                        Case "11"

                            ' Same count-first pattern as the 10 line. A single well-formed 11
                            ' line is checked field by field, and only if that passes is the
                            ' address rule applied: a zero Numero together with a blank
                            ' Complemento is rejected on field 16.
                            Inc(oSummTR11.Total, 1)
                            If Len(sRow) <> 126 Then
                                'Reg tam 1
                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 1, "11", sRow)

                            ElseIf oSummTR11.Total > 1 Then
                                'Reg ja processado 8
                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 8, "11", sRow)

                            Else

                                If ValidaLinha(sRow, "11", n) Then


                                    If Val(oTR11.Numero) = 0 And Trim(oTR11.Complemento) = "" Then
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 9, "11", sRow, 16)

                                    End If

                                End If

                            End If
                            '================================================================
                            'Detalhes
                            '================================================================
                        Case "65"
                            ' Each 65 line is counted and must be 126 long. Its two-letter code at
                            ' position 104 must match, ignoring case, the code PreValida stored in
                            ' oFile.UFCGCTE from the first 65 line.
                            Inc(oSummTR65.Total, 1)
                            If Len(sRow) <> 126 Then
                                'Reg tam 1
                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 1, "65", sRow)

                            Else
                                'confere a UF
                                If UCase(oFile.UFCGCTE) <> UCase(Mid(sRow, 104, 2)) Then
                                    'uf divergente 45
                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 45, "65", sRow, 35)
                                    bRejeicao = True

                                End If

                                ' Optional 8-character value at position 84. Blank passes; a
                                ' filled value must still be eight characters after trimming,
                                ' contain no comma or point, and be numeric. For example, two
                                ' spaces followed by 123456 trims to six characters and is
                                ' rejected as short before the other tests run.
                                If Len(Trim(Mid(sRow, 84, 8))) > 0 Then
                                    If Len(Trim(Mid(sRow, 84, 8))) < 8 Then
                                        'valor do cred tam invalido 49
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 49, "65", sRow, 32)
                                        bRejeicao = True
                                    ElseIf InStr(1, Trim(Mid(sRow, 84, 8)), ",") > 0 Or InStr(1, Trim(Mid(sRow, 84, 8)), ".") > 0 Then
                                        'Support Ticket #6603 e solicitado que seja adicionado criticas para valores com ponto ou virgula
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 37, "65", sRow, 32)
                                        bRejeicao = True
                                    ElseIf Not IsNumeric(Trim(Mid(sRow, 84, 8))) Then
                                        'valor invalido 61
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 61, "65", sRow, 32)
                                        bRejeicao = True

                                    End If
                                End If

                                ' The 7-character code at position 106 follows the same rules and,
                                ' when nonzero, must also be accepted by MunIbge; an all-zero code
                                ' skips that lookup. Every failure here sets bRejeicao, so the
                                ' line neither becomes sLastRow nor reaches ValidaLinha.
                                If Len(Trim(Mid(sRow, 106, 7))) > 0 Then
                                    If Len(Trim(Mid(sRow, 106, 7))) < 7 Then
                                        'valor do cred tam invalido 49
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 49, "65", sRow, 36)
                                        bRejeicao = True
                                    ElseIf InStr(1, Trim(Mid(sRow, 106, 7)), ",") > 0 Or InStr(1, Trim(Mid(sRow, 106, 7)), ".") > 0 Then
                                        'Support Ticket #6603 e solicitado que seja adicionado criticas para valores com ponto ou virgula
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 37, "65", sRow, 36)
                                        bRejeicao = True
                                    ElseIf IsNumeric(Trim(Mid(sRow, 106, 7))) Then
                                        'testa validade de código municipal - ticket 4229
                                        If Not Val(Mid(sRow, 106, 7)) = 0 Then
                                            iMunIbge = CInt(Trim(Mid(sRow, 106, 7)))

                                            If Not oMunIbge.ValidaMunIbge(iMunIbge) Then
                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 38, "65", sRow, 36)
                                                bRejeicao = True

                                            End If
                                        End If

                                    Else
                                        'valor invalido 61
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 61, "65", sRow, 36)
                                        bRejeicao = True

                                    End If
                                Else
                                    'Brancos não da critica

                                End If

                                ' Ordering is checked against the last accepted line. After a 10
                                ' or 11, no order applies. After another 65, the 28 characters
                                ' from position 3 act as a sort key. A larger key with a new first
                                ' 14 characters closes the previous establishment, and a smaller
                                ' key is out of order. With an equal key, the 26 characters from
                                ' position 31 must not decrease.
                                Select Case Left(sLastRow, 2)
                                    Case "10"

                                    Case "11"

                                    Case "65"
                                        If Mid(sRow, 3, 28) > Mid(sLastRow, 3, 28) Then
                                            ' When the first 14 characters change, CheckSum
                                            ' reports every accumulated period of the previous key
                                            ' that no 66 line confirmed. The accumulator then
                                            ' restarts with a single empty slot.
                                            If Mid(sRow, 3, 14) <> Mid(sLastRow, 3, 14) Then
                                                'diferente tipo 66/90 ao ler crea/uf, troca de estabelic
                                                'gera erro para o acumulado do estabelec
                                                Call CheckSum(n, "65")
                                                'zera o acumulador
                                                ReDim oAcumPeriodo(0)
                                                iAcumPeriodoIdx = 0


                                            End If
                                        ElseIf Mid(sRow, 3, 28) < Mid(sLastRow, 3, 28) Then
                                            'registro fora de ordem 10
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 10, "65", sRow)
                                            bRejeicao = True

                                        ElseIf Mid(sRow, 31, 26) < Mid(sLastRow, 31, 26) Then

                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 11, "65", sRow)
                                            bRejeicao = True

                                        End If


                                        'Acrescenta periodo
                                        If Not bRejeicao Then

                                            ' A new slot is opened only when the six-character
                                            ' period at position 31 differs from the last accepted
                                            ' line's period. After the reset above, the new slot
                                            ' is index 1 and slot 0 keeps Key 0, which CheckSum
                                            ' ignores. For example, periods P, P, Q on consecutive
                                            ' lines following an 11 use slots 0, 0 and 1.
                                            If Mid(sRow, 31, 6) <> Mid(sLastRow, 31, 6) Then
                                                iAcumPeriodoIdx = UBound(oAcumPeriodo) + 1
                                                ReDim Preserve oAcumPeriodo(iAcumPeriodoIdx)
                                            End If
                                        End If


                                    ' After a 66, the next 65 must start a strictly larger
                                    ' 14-character key. If it does, the 66 block is over, so the
                                    ' accumulator is audited and reset. No new slot is opened
                                    ' here, so this line's period goes into slot 0.
                                    Case "66"
                                        If Not Mid(sRow, 3, 14) > Mid(sLastRow, 3, 14) Then
                                            'registro fora de ordem 12
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 12, "65", sRow)
                                            bRejeicao = True

                                        End If

                                        'verifica o arumulo a cada mudanca de crea/uf, Ok
                                        If Not bRejeicao Then

                                            Call CheckSum(n, "65")
                                            'zera o acumulador
                                            ReDim oAcumPeriodo(0)
                                            iAcumPeriodoIdx = 0


                                        End If
                                    ' Any other previous type, such as a 90 or an unrecognised
                                    ' numeric code that was kept as sLastRow, puts the 65 out of
                                    ' order.
                                    Case Else
                                        'registro fora de ordem 13
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 13, "65", sRow)
                                        bRejeicao = True

                                End Select


                                'faz validacao dos campos
                                sTR65Valor = Mid(sRow, pFields(29).PosIni, pFields(29).Tamanho)
                                'trata acumulado invalido como registro 66 nao encontrado
                                If Not IsNumeric(sTR65Valor) Or InStr(1, sTR65Valor, " ") > 0 Or InStr(1, sTR65Valor, ",") > 0 Or InStr(1, sTR65Valor, ".") > 0 Then
                                    ' The field at pFields(29) must be numeric with no space,
                                    ' comma or point. Otherwise the line is marked, which skips
                                    ' both the field checks and the accumulation below.
                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 37, "65", sRow, 29)
                                    bRejeicao = True

                                End If

                                ' Only lines that passed the UF, value, code and ordering checks
                                ' get here. The header comparisons, date range and indicator
                                ' checks run only if ValidaLinha found no rejection among fields
                                ' 22 to 36, but the amount is accumulated either way.
                                If Not bRejeicao Then


                                    If ValidaLinha(sRow, "65", n) Then


                                        '*CNPJ*
                                        'no crea nao pode ser igual ao do cabecalho
                                        If oTR10.CNPJ = Mid(sRow, 3, 14) Then
                                            'crea nao pode ser igual ao do cabeçalho 14
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 14, "65", sRow, 23)

                                        End If


                                        ' A blank IE at position 17 is not compared with the
                                        ' header's IE; a filled one must differ from it. The same
                                        ' applies to the CNPJ at position 3 against the header's
                                        ' CNPJ just above.
                                        If Trim(Mid(sRow, 17, 14)) <> "" Then
                                            If oTR10.IE = Mid(sRow, 17, 14) Then
                                                'Inscrição Municipal não pode ser igual ao do Cabeçalho 15
                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 15, "65", sRow, 24)
                                            End If

                                        End If

                                        'data < inicio periodo
                                        oDtTemp = MatchDate(Mid(sRow, 31, 8), "YYYYMMDD")
                                        ' The date at position 31 must fall within the header
                                        ' period, with both bounds inclusive. These bounds come
                                        ' from the accepted 10 line read earlier in this pass.
                                        If oDtTemp < oDtIniCheck Then
                                            'data nao pertence ao periodo 16
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 16, "65", sRow, 25)
                                            'data > fim periodo
                                        ElseIf oDtTemp > oDtFimCheck Then
                                            'data nao pertence ao periodo 16
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 16, "65", sRow, 25)

                                        End If

                                        ' The 18 characters at position 39 are compared with three
                                        ' literal zero forms: all zeros, a zero followed by
                                        ' spaces, and spaces followed by a zero.
                                        If Mid(sRow, 39, 18) = "000000000000000000" Or Mid(sRow, 39, 18) = "0                 " Or Mid(sRow, 39, 18) = "                 0" Then
                                            'Valor Acumulado não pode ser ZERO 17
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 17, "65", sRow, 26)

                                        End If

                                        'D/C nao pode ser ZERO  \ D = 1; C = 2
                                        If Not (Mid(sRow, 57, 1) = "1" Or Mid(sRow, 57, 1) = "2") Then
                                            'D/C no acumulado é inválido 38
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 38, "65", sRow, 27)

                                        End If

                                        'Ind Crédito/débito, esta na consistencia
                                        If Not (Mid(sRow, 58, 1) = "2" Or Mid(sRow, 58, 1) = "3" Or Mid(sRow, 58, 1) = "4" Or Mid(sRow, 58, 1) = "5") Then
                                            'D/C no acumulado é inválido 38
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 38, "65", sRow, 28)

                                        End If
                                    End If

                                    'acumula o sum de cada registro
                                    Select Case Mid(sRow, 57, 1)
                                        ' Mark '1' adds the amount to Credito and '2' adds it to
                                        ' Debito. The 66 checks read Credito with GetSum type 1
                                        ' and Debito with type 0, so both sides must change
                                        ' together. A non-numeric period at 31 makes CDbl throw,
                                        ' and the Catch then ends the whole run.
                                        Case "1"
                                            'inclui no acumulador o periodo
                                            oAcumPeriodo(iAcumPeriodoIdx).Key = CInt(CDbl(Mid(sRow, 31, 6)))
                                            ' Example: three lines of one period with marks 1, 1
                                            ' and 2 and amounts 100, 50 and 30 leave Credito 150
                                            ' and Debito 30. The matching 66 line must repeat
                                            ' those values at positions 37 and 55.
                                            oAcumPeriodo(iAcumPeriodoIdx).Credito = oAcumPeriodo(iAcumPeriodoIdx).Credito + CDbl(Mid(sRow, 59, 13))

                                        Case "2"
                                            'inclui no acumulador o periodo
                                            oAcumPeriodo(iAcumPeriodoIdx).Key = CInt(CDbl(Mid(sRow, 31, 6)))
                                            oAcumPeriodo(iAcumPeriodoIdx).Debito = oAcumPeriodo(iAcumPeriodoIdx).Debito + CDbl(Mid(sRow, 59, 13))
                                        ' Any other mark still records the period key, using Val,
                                        ' but adds no amount. CheckSum can therefore still demand
                                        ' a 66 line for that period, unless Val yields 0, which
                                        ' leaves Key 0 and is ignored.
                                        Case Else
                                            'nao encontrou tipo valido
                                            oAcumPeriodo(iAcumPeriodoIdx).Key = CInt(Val(Mid(sRow, 31, 6)))

                                    End Select


                                End If

                            End If


                            '================================================================
                            'Totais
                            '================================================================
                        Case "66"
                            ' Each 66 line is counted and must be 126 long. Its period is the six
                            ' characters at position 31, its credit total the 18 at 37 and its
                            ' debit total the 18 at 55. The branch taken depends on the type of
                            ' the last accepted line.
                            Inc(oSummTR66.Total, 1)
                            If Len(sRow) <> 126 Then
                                'Reg tam 1
                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 1, "66", sRow)

                            Else


                                Select Case Left(sLastRow, 2)
                                    Case "11"
                                        ' With no 65 line before it, nothing was accumulated, so
                                        ' both totals must be zero.
                                        If Not Val(Mid(sRow, 37, 18)) = 0 Or Not Val(Mid(sRow, 55, 18)) = 0 Then
                                            'Acum debito/credito deve ser ZERO 18
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 18, "66", sRow, 40)
                                        End If

                                    Case "65"
                                        ' Directly after 65 lines, the 66 must carry the same
                                        ' 14-character key. Its period must then form a valid date
                                        ' with day 01, lie within the header's months, and agree
                                        ' with the accumulator. For example, a period in range
                                        ' with no accumulated slot makes GetSum return -1, and
                                        ' then the totals must be zero.
                                        If Mid(sRow, 3, 14) <> Mid(sLastRow, 3, 14) Then
                                            '66 deve vir uma vez para cada estabelecimento 19
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 19, "66", sRow)
                                            bRejeicao = True

                                        Else

                                            'confere se é valido o periodo
                                            If Not CheckDate(Mid(sRow, 31, 6) & "01", "YYYYMMDD") Then
                                                'periodo invalido 20
                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 20, "66", sRow, 40)
                                                bRejeicao = True
                                            Else
                                                Texto = Mid(sRow, 31, 6)
                                                ' Periods are compared as numbers with the first six
                                                ' characters of the header's DataInicial and
                                                ' DataFinal, so both month bounds are inclusive.
                                                If Val(Texto) < Val(Left(oTR10.DataInicial, 6)) Or Val(Texto) > Val(Left(oTR10.DataFinal, 6)) Then
                                                    'periodo invalido
                                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 21, "66", sRow, 40)
                                                    bRejeicao = True
                                                Else


                                                    'confere se o valor esta correto no acumulador
                                                    s = GetSum(CInt(Val(Mid(sRow, 31, 6))), 1)


                                                    ' GetSum marks the slot it found as checked, which
                                                    ' keeps CheckSum from reporting that period later.
                                                    ' The debit lookup finds the same slot.
                                                    If s <> -1 Then

                                                        If s <> Val(Mid(sRow, 37, 18)) Then
                                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 22, "66", sRow, 41)

                                                        End If

                                                        'debito
                                                        s = GetSum(CInt(Val(Mid(sRow, 31, 6))), 0)

                                                        If s <> Val(Mid(sRow, 55, 18)) Then
                                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 22, "66", sRow, 42)

                                                        End If
                                                    Else
                                                        ' Val reads the 36 characters from position 37, both
                                                        ' totals together, as one number, so both must be
                                                        ' zero for the line to pass.
                                                        If Val(Mid(sRow, 37, 36)) <> 0 Then
                                                            'Acum debito/credito deve ser ZERO
                                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 23, "66", sRow, 40)

                                                        End If
                                                    End If

                                                End If
                                            End If

                                        End If

                                    ' A further 66 with the same key must have a strictly later
                                    ' period: an equal period is a duplicate and a smaller one is
                                    ' out of order. The date test here rebuilds DDMMYYYY from the
                                    ' same six characters, and the GetSum key joins year and month
                                    ' back into the same number as the period at 31.
                                    Case "66"
                                        If Mid(sRow, 3, 14) < Mid(sLastRow, 3, 14) Then
                                            'registro fora de ordem 24
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 24, "66", sRow)
                                            bRejeicao = True
                                        ElseIf Mid(sRow, 3, 14) = Mid(sLastRow, 3, 14) Then
                                            'registro fora de ordem
                                            If Mid(sRow, 31, 6) = Mid(sLastRow, 31, 6) Then
                                                'duplicidade do 66 25
                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 25, "66", sRow, 40)
                                                bRejeicao = True
                                            ElseIf Mid(sRow, 31, 6) < Mid(sLastRow, 31, 6) Then
                                                'registro fora de ordem
                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 46, "66", sRow, 40)
                                                bRejeicao = True
                                            Else
                                                'confere se é valido o periodo, levando enconta que pode passar de ano para ano
                                                If Not CheckDate("01" & Mid(sRow, 35, 2) & Mid(sRow, 31, 4), "DDMMYYYY") Then
                                                    'periodo invalido 20
                                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 20, "66", sRow, 40)
                                                    bRejeicao = True
                                                Else
                                                    Texto = Mid(sRow, 31, 6)
                                                    If Val(Texto) < Val(Left(oTR10.DataInicial, 6)) Or Val(Texto) > Val(Left(oTR10.DataFinal, 6)) Then
                                                        'periodo invalido
                                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 21, "66", sRow, 40)
                                                        bRejeicao = True
                                                    Else


                                                        'confere se o valor esta correto no acumulador
                                                        s = GetSum(CInt(Val(Mid(sRow, 31, 4) & Mid(sRow, 35, 2))), 1)

                                                        If s <> -1 Then
                                                            If s <> Val(Mid(sRow, 37, 18)) Then
                                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 22, "66", sRow, 41)

                                                            End If

                                                            'debito
                                                            s = GetSum(CInt(Val(Mid(sRow, 31, 4) & Mid(sRow, 35, 2))), 0)

                                                            If s <> Val(Mid(sRow, 55, 18)) Then
                                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 22, "66", sRow, 42)

                                                            End If
                                                        Else
                                                            If Val(Mid(sRow, 37, 36)) <> 0 Then
                                                                'Acum debito/credito deve ser ZERO
                                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 23, "66", sRow, 40)

                                                            End If
                                                        End If

                                                    End If
                                                End If


                                            End If
                                        ElseIf Mid(sRow, 3, 28) > Mid(sLastRow, 3, 28) Then


                                            ' A larger key after a 66 starts a key that had no 65
                                            ' lines. The previous accumulator is audited and
                                            ' cleared, the period is checked, and both totals must
                                            ' be zero because nothing was accumulated for this
                                            ' key.
                                            Call CheckSum(n, "66")

                                            'zera o acumulador
                                            ReDim oAcumPeriodo(0)
                                            iAcumPeriodoIdx = 0

                                            'confere se é valido o periodo, levando enconta que pode passar de ano para ano
                                            If Not CheckDate(Mid(sRow, 31, 6) & "01", "YYYYMMYY") Then
                                                'periodo invalido 20
                                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 20, "66", sRow, 40)
                                                bRejeicao = True
                                            Else
                                                Texto = Mid(sRow, 31, 6)

                                                If Val(Texto) < Val(Left(oTR10.DataInicial, 6)) Or Val(Texto) > Val(Left(oTR10.DataFinal, 6)) Then
                                                    'periodo invalido
                                                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 21, "66", sRow, 40)
                                                    bRejeicao = True
                                                Else


                                                    'debito
                                                    If Val(Mid(sRow, 37, 18)) <> 0 Or Val(Mid(sRow, 55, 18)) <> 0 Then
                                                        'Acum debito/credito deve ser ZERO
                                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 23, "66", sRow, 40)

                                                    End If
                                                End If
                                            End If
                                        End If

                                    ' Any other previous type, such as a 10 or a 90, puts this 66
                                    ' out of order.
                                    Case Else
                                        'registro fora de ordem
                                        Call AddErr(n, 0, ERR_TYPE.Rejeicao, 26, "66", sRow)
                                        bRejeicao = True

                                End Select


                                ' Field checks for fields 37 to 42 run only on lines that none of
                                ' the branches above marked.
                                If Not bRejeicao Then

                                    'Validacao da Linha
                                    Call ValidaLinha(sRow, "66", n)

                                End If


                            End If
                            '=-=-=======================================================-
                        Case "90"

                            ' The trailer is counted first. A second 90, or a 90 on any line other
                            ' than the last one counted by TextFileRowCountFSO, is rejected and
                            ' its remaining checks are skipped.
                            Inc(oSummTR90.Total, 1)

                            If oSummTR90.Total > 1 Then
                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 27, "90", sRow)
                                bRejeicao = True
                            ElseIf n <> oFile.RowsCount Then
                                Call AddErr(n, 0, ERR_TYPE.Rejeicao, 28, "90", sRow)
                                bRejeicao = True

                            Else
                                ' Both branches first audit the open accumulator, since no 66 line
                                ' can follow. The length, header match, field table and count
                                ' checks run only when the previous accepted line is not a 65. On
                                ' a wrong length, Exit Select skips the rest.
                                Select Case Left(sLastRow, 2)
                                    Case "65"
                                        Call CheckSum(n, "90")
                                        'zera o acumulador
                                        ReDim oAcumPeriodo(0)
                                        iAcumPeriodoIdx = 0
                                    Case Else
                                        Call CheckSum(n, "90")
                                        'zera o acumulador
                                        ReDim oAcumPeriodo(0)
                                        iAcumPeriodoIdx = 0


                                        If Len(sRow) <> 126 Then
                                            'Reg tam 1
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 1, "90", sRow)
                                            bRejeicao = True
                                            Exit Select
                                        End If

                                        If Mid(sRow, 3, 14) <> oTR10.CNPJ Then
                                            'crea deve ser igual ao do cabecalho 29
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 29, "90", sRow, 44)

                                        End If

                                        If Mid(sRow, 17, 14) <> oTR10.IE Then
                                            'Inscrição deve ser igual a do Cabeçalho 30
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 30, "90", sRow, 45)

                                        End If


                                        ' The counts compared below are: the 12 characters at 33
                                        ' against every 65 line counted so far, the 12 at 47
                                        ' against every 66 line, and the 12 at 61 against the
                                        ' file's row count. The per-type totals include rejected
                                        ' and duplicate lines, because they are incremented before
                                        ' any check.
                                        Call ValidaLinha(sRow, "90", n)

                                        'confere o número total de registro tipo 65
                                        If Val(Mid(sRow, 33, 12)) <> oSummTR65.Total Then
                                            ' campos nr de reg 31
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 31, "90", sRow, 47)

                                        End If

                                        'confere o número total de registro tipo 66
                                        If Val(Mid(sRow, 47, 12)) <> oSummTR66.Total Then
                                            ' campos nr de reg 32
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 32, "90", sRow, 49)

                                        End If

                                        'confere o total geral do arquivo
                                        If Val(Mid(sRow, 61, 12)) <> oFile.RowsCount Then
                                            ' campos nr de reg 33
                                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 33, "90", sRow, 51)

                                        End If

                                End Select

                            End If


                        ' An unrecognised two-digit code is rejected but not marked. It therefore
                        ' still becomes sLastRow, and a following 65 or 66 line is reported out of
                        ' order.
                        Case Else
                            Call AddErr(n, 0, ERR_TYPE.Rejeicao, 34, Texto, sRow)

                    End Select

                    'guarda a linha anterior caso nao tenha ocorrido um fim de arq ou fora de ordem
                    If Not bRejeicao Then
                        sLastRow = sRow
                    End If
                End If
' Every path reaches this label, including skipped comment lines and duplicates. The loop stops
' once more than 30000 rejections have been counted, the same limit AddErr uses for storage.
ProxReg:

                'checka o numero maximo de erros p/ rejeicao
                If mCountRej > 30000 Then
                    Exit Do
                End If

            Loop

            ' When no 90 line was read and the rejection limit was not passed, the missing trailer
            ' is reported on the last line read. Its empty type label means AcumulaTR counts it
            ' under no type.
            If Not bEndRead Then
                If oSummTR90.Total = 0 And mCountRej <= 30000 Then
                    'reg tipo 90 nao existe 35
                    Call AddErr(n, 0, ERR_TYPE.Rejeicao, 35, "", sRow)
                End If
            End If

            ' The file handle and the municipal table are released before returning.
            FileClose(file)

            oMunIbge = Nothing

        Catch ex As Exception
            ' The file is closed before logging. The context records the path, the current line
            ' and its number.
            FileClose(file)
            Texto = "pFilePath=" & pFilePath & vbNewLine & _
                    "sRow=" & sRow & vbNewLine & _
                    "i=" & CStr(n)
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", Texto, Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try


    End Sub
    ''' <summary>
    ''' Finds the last day of pDate's month: move one month ahead, take the first day of that month,
    ''' and step back one day. For the 31st of January, DateAdd lands at the end of February,
    ''' DateSerial gives the first of February, and one day back returns 31. Only the year and month
    ''' of the shifted date are used, so DateAdd's clamping of the day has no effect.
    ''' </summary>
    Private Function LastDayOfMonth(pDate As DateTime) As Short
        Try
            Dim t As DateTime

            t = DateAdd(DateInterval.Month, 1, pDate)
            t = DateAdd(DateInterval.Day, -1, DateSerial(Year(t), Month(t), 1))

            LastDayOfMonth = CShort(t.Day)

        Catch ex As Exception
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "pDate=" & CStr(pDate), Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

    End Function

    ''' <summary>
    ''' Accumulator for the current 14-character key, with one TYP_RECORD per period seen in its 65
    ''' lines. ValidaRegs resets it with ReDim to a single zeroed slot on every key change and at
    ''' the trailer.
    ''' </summary>
    Private oAcumPeriodo() As TYP_RECORD
    ''' <summary>
    ''' Returns the debit (bType 0) or the credit (any other bType) of the first slot whose Key
    ''' equals lKey, and marks that slot as checked. A result of -1 means no slot has that key. The
    ''' scan runs linearly from slot 0, so if a key appears twice only the first slot is ever
    ''' reported.
    ''' </summary>
    Private Function GetSum(ByRef lKey As Integer, ByRef bType As Byte) As Double
        Dim i As Short

        Try
            GetSum = -1
            For i = 0 To UBound(oAcumPeriodo)
                If oAcumPeriodo(i).Key = lKey Then
                    If bType = 0 Then
                        GetSum = oAcumPeriodo(i).Debito
                    Else
                        GetSum = oAcumPeriodo(i).Credito
                    End If

                    oAcumPeriodo(i).Check = True

                    Exit For

                End If
            Next
        Catch ex As Exception
            Dim sAux As String = "lKey=" & CStr(lKey) & vbNewLine & _
                                 "bType=" & CStr(bType)
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", sAux, Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

    End Function
    ''' <summary>
    ''' Reports every slot with a nonzero Key that no GetSum call marked. For each one it adds a
    ''' message naming the period to the error table through AddErrTable, then records a rejection
    ''' with the returned index on line lRow under the label sTR. Example: slots with keys A
    ''' (checked) and B (unchecked) produce one rejection mentioning B.
    ''' </summary>
    Private Function CheckSum(ByRef lRow As Integer, ByRef sTR As String) As Boolean
        Dim i, j As Short
        Dim sAux As String

        Try
            For i = 0 To UBound(oAcumPeriodo)
                If Not oAcumPeriodo(i).Check And oAcumPeriodo(i).Key <> 0 Then
                    j = AddErrTable("Registro tipo 66 não encontrado para o período " & CStr(oAcumPeriodo(i).Key))
                    Call AddErr(lRow, 0, ERR_TYPE.Rejeicao, j, sTR, "")
                End If
            Next
        Catch ex As Exception
            sAux = "lRow=" & CStr(lRow) & vbNewLine & _
                    "sTR=" & sTR
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", sAux, Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try


    End Function

    ''' <summary>
    ''' One accumulator slot. Key is the numeric period from position 31 of a 65 line, Debito and
    ''' Credito hold the summed amounts, and Check is set once a 66 line has looked the slot up.
    ''' </summary>
    Private Structure TYP_RECORD
        Dim Key As Integer
        Dim Debito As Double
        Dim Credito As Double
        Dim Check As Boolean
    End Structure

    Private Sub Ordena()
        Dim i, j, k As Integer
        Dim TErrAux As TYP_ERR


        Try

            For i = 1 To ErrorsCount - 1
                k = i
                For j = i + 1 To ErrorsCount - 1
                    If pErro(j).Record < pErro(k).Record Then
                        k = j
                    End If
                Next
                TErrAux.Description = pErro(j).Description
                TErrAux.IndexField = pErro(j).IndexField
                TErrAux.Record = pErro(j).Record
                TErrAux.TR = pErro(j).TR
                TErrAux.Type = pErro(j).Type
                pErro(j).Description = pErro(j - 1).Description
                pErro(j).IndexField = pErro(j - 1).IndexField
                pErro(j).Record = pErro(j - 1).Record
                pErro(j).TR = pErro(j - 1).TR
                pErro(j).Type = pErro(j - 1).Type
                pErro(j - 1).Description = TErrAux.Description
                pErro(j - 1).IndexField = TErrAux.IndexField
                pErro(j - 1).Record = TErrAux.Record
                pErro(j - 1).TR = TErrAux.TR
                pErro(j - 1).Type = TErrAux.Type
            Next
        Catch ex As Exception
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

    End Sub

    Private Function PreValida() As Boolean
        Dim srArquivo As StreamReader
        Dim sTexto As String
        Dim sTipoRegistro As String
        Dim i As Integer
        Dim iSgl As Short
        Dim sAux1 As String
        Dim sAux2 As String
        Dim iCodUF As Integer

        Try

            PreValida = False

            ' New header structures and an empty UF on each run, so values from an earlier file
            ' are not reused.
            oTR10 = New TYP_TR10
            oTR11 = New TYP_TR11

            oFile.UFCGCTE = ""

            srArquivo = New StreamReader(oFile.PathName, System.Text.Encoding.Default)

            ' If the file has fewer lines, ReadLine returns Nothing and Left gives an empty
            ' string. A missing line therefore fails the type check instead of throwing.
            sTexto = srArquivo.ReadLine() '1o registro

            sTipoRegistro = Left(sTexto, 2)
            If sTipoRegistro <> "10" Then
                '1 Reg tam 1
                Call AddErr(1, 10, ERR_TYPE.Rejeicao, 50, "10", CStr(1))

            ElseIf Len(sTexto) <> 126 Then
                '1 Reg tam 1
                Call AddErr(1, 10, ERR_TYPE.Rejeicao, 51, "10", CStr(1))
            Else

                ' oTR10 is filled from this line by LSet. ValidaRegs later reads its CNPJ, IE, UF
                ' and dates for the header, 65 and 90 checks.
                oTR10.LSet(sTexto)

                sTexto = srArquivo.ReadLine() '2o registro

                sTipoRegistro = Left(sTexto, 2)
                If sTipoRegistro <> "11" Then
                    '1 Reg tam 1
                    Call AddErr(2, 11, ERR_TYPE.Rejeicao, 52, "11", CStr(1))

                ElseIf Len(sTexto) <> 126 Then
                    '1 Reg tam 1
                    Call AddErr(2, 11, ERR_TYPE.Rejeicao, 53, "11", CStr(1))
                Else


                    oTR11.LSet(sTexto)


                    'set information about the file


                    oFile.DateTime = System.IO.File.GetLastWriteTime(oFile.PathName)

                    oFile.Size = FileLen(oFile.PathName)

                    ' Report metadata is written here, before any Criticas or Resumo, so it
                    ' appears in every report whose first two lines parse. The version comes from
                    ' this class's own assembly.
                    xwResultado.WriteStartElement("DadosDLL")
                    xwResultado.WriteElementString("VersaoDLL", Me.GetType.Assembly.GetName.Version.ToString())
                    xwResultado.WriteEndElement()

                    xwResultado.WriteStartElement("DadosArquivo")

                    xwResultado.WriteElementString("NomeArquivo", oFile.PathName)
                    xwResultado.WriteElementString("Tamanho", CStr(oFile.Size))
                    xwResultado.WriteElementString("CNPJ", oTR10.CNPJ)

                    xwResultado.WriteElementString("IE", oTR10.IE)
                    xwResultado.WriteElementString("Administradora", oTR10.NomeAdministradora)
                    xwResultado.WriteElementString("VersaoLayout", oTR10.VersaoLayout)
                    xwResultado.WriteElementString("Municipio", oTR10.Municipio)
                    xwResultado.WriteElementString("UF", oTR10.UF)
                    xwResultado.WriteElementString("FAX", oTR10.FAX)

                    xwResultado.WriteElementString("DataInicial", oTR10.DataInicial)
                    xwResultado.WriteElementString("DataFinal", oTR10.DataFinal)

                    ' Known codes get a readable label appended; any other code is written
                    ' unchanged. The same rule applies to NaturezaOperacao and FinalidadeArquivo
                    ' below.
                    If oTR10.IDConvenio = "2" Then
                        xwResultado.WriteElementString("Convenio", oTR10.IDConvenio & " - Convênio ECF 01/01")
                    Else
                        xwResultado.WriteElementString("Convenio", oTR10.IDConvenio)
                    End If


                    Select Case oTR10.IDNatOperacao
                        Case "4"
                            xwResultado.WriteElementString("NaturezaOperacao", oTR10.IDNatOperacao & " - Informações prestadas com autorização das empresas")
                        Case "5"
                            xwResultado.WriteElementString("NaturezaOperacao", oTR10.IDNatOperacao & " - Informações prestadas sob intimação do fisco")
                        Case Else
                            xwResultado.WriteElementString("NaturezaOperacao", oTR10.IDNatOperacao)
                    End Select


                    Select Case oTR10.FinalidadeArquivo
                        Case "1"
                            xwResultado.WriteElementString("FinalidadeArquivo", oTR10.FinalidadeArquivo & " - Normal")
                        Case "2"
                            xwResultado.WriteElementString("FinalidadeArquivo", oTR10.FinalidadeArquivo & " - Retificação total de arquivo")
                        Case "3"
                            xwResultado.WriteElementString("FinalidadeArquivo", oTR10.FinalidadeArquivo & " - Retificação aditiva de arquivo")
                        Case "4"
                            xwResultado.WriteElementString("FinalidadeArquivo", oTR10.FinalidadeArquivo & " - Retificação corretiva de arquivo")
                        Case Else
                            xwResultado.WriteElementString("FinalidadeArquivo", oTR10.FinalidadeArquivo)
                    End Select

                    xwResultado.WriteEndElement()

                    'linhas rejeitadas nao vao para o comparativo.
                    Call ValidaLinha(oTR10.Value, "10", 1)

                    'linhas rejeitadas nao vao para o comparativo.
                    Call ValidaLinha(oTR11.Value, "11", 2)

                    ' The 10 line's field-table checks run only here; the 11 line is field-checked
                    ' again during the full pass. GetRejSum is used as a Boolean, so any nonzero
                    ' rejection count aborts the run with error 54.
                    If GetRejSum() Then
                        'troubled log file 54
                        Call AddErr(1, 10, ERR_TYPE.Rejeicao, 54, "10", CStr(3), 0)

                        'neste caso, aborta

                        LoadErr()
                        ' Totals are forced to 1 so the Resumo shows the two header lines that
                        ' were read. CalculaResumo then counts them as rejected or warned.
                        oSummTR10.Total = 1
                        oSummTR11.Total = 1
                        CalculaResumo()
                        MontaResultado()

                    Else

                        ' The third line decides the UF. A 65 supplies it, a 90 means the file has
                        ' no 65 records, and anything else ends the pre-check.
                        sTexto = srArquivo.ReadLine()


                        sTipoRegistro = Left(sTexto, 2)
                        If Not IsNumeric(sTipoRegistro) Then
                            Call AddErr(3, 65, ERR_TYPE.Rejeicao, 63, "65", CStr(3), 0)
                            LoadErr()
                            oSummTR10.Total = 1
                            oSummTR11.Total = 1
                            CalculaResumo()
                            MontaResultado()
                        Else
                            If IsNumeric(sTipoRegistro) Then

                                If CDbl(sTipoRegistro) = 65 Then


                                    ' The UF is taken from position 104 of the first 65 line, and
                                    ' every later 65 line must match it.
                                    oFile.UFCGCTE = Mid(sTexto, 104, 2)

                                    'cria uma tabela com as UF validas

                                    sAux1 = "AC;AL;AM;AP;BA;CE;DF;ES;GO;MA;MG;MS;MT;PA;PB;PE;PI;PR;RJ;RN;RO;RR;RS;SC;SE;SP;TO"
                                    sAux2 = "12;27;13;16;29;23;53;32;52;21;31;50;51;15;25;26;22;41;33;24;11;14;43;42;28;35;17"

                                    ' The two lists are aligned: each entry takes three
                                    ' characters, so the n-th entry of both starts at 1 + 3 × (n −
                                    ' 1). For SP, the 26th entry at position 76, the matching
                                    ' number is 35, giving UfIbge 35 and UfMunIbge 350000000. The
                                    ' line's code is not upper-cased, so a lowercase code finds no
                                    ' match.
                                    iSgl = 1 'primeira UF

                                    iCodUF = 0
                                    For i = 1 To 27
                                        If oFile.UFCGCTE = Mid(UCase(sAux1), iSgl, 2) Then
                                            iCodUF = CInt(Mid(sAux2, iSgl, 2))
                                            Exit For
                                        End If
                                        iSgl = iSgl + 3
                                    Next
                                    'monta um codigo passando codigo da UF para decimal de 7 digitos

                                    oFile.UfIbge = CByte(iCodUF)
                                    oFile.UfMunIbge = iCodUF * 10000000

                                    ' When nothing matches, the For loop ends with i at 28; that
                                    ' is how a missing UF is detected here and again at the abort
                                    ' test below. UfIbge is then 0.
                                    If i > 27 Then
                                        'UF nao encontrada 55
                                        Call AddErr(3, 65, ERR_TYPE.Rejeicao, 55, "65", CStr(3), 0)

                                    End If


                                    ' FinalidadeArquivo is compared as text, so "3" and "4" count
                                    ' as greater than "2". Setting i to 99 is how a failed rule
                                    ' reaches the abort branch.
                                    If oTR10.FinalidadeArquivo > "2" And Mid(sTexto, 104, 2) = "RN" Then
                                        'movimento do rn nao pode ser 'substituto' 56
                                        Call AddErr(3, 65, ERR_TYPE.Rejeicao, 56, "65", CStr(3), 0)
                                        i = 99
                                    ElseIf oTR10.FinalidadeArquivo = "4" And Mid(sTexto, 104, 2) <> "BA" Then
                                        'Arquivo do tipo corretivo so pode ser informado pelas empresas de BA 57
                                        Call AddErr(3, 65, ERR_TYPE.Rejeicao, 57, "65", CStr(3), 0)
                                        i = 99
                                    End If


                                ElseIf CDbl(sTipoRegistro) = 90 Then
                                    ' A 90 on the third line leaves i at 0, so the file passes
                                    ' with UFCGCTE empty.
                                    i = 0 'arquivode alem mar, sem controle de abrangencia geografica

                                Else
                                    'TR inexistente
                                    Call AddErr(3, 65, ERR_TYPE.Rejeicao, 58, "65", CStr(3), 0)
                                    i = 99

                                End If
                                ' i above 27 means the UF was not found or a rule failed. The
                                ' totals are set so the Resumo shows the lines that were read, and
                                ' the report is completed here.
                                If i > 27 Then
                                    oSummTR10.Total = 1
                                    oSummTR11.Total = 1

                                    If IsNumeric(sTipoRegistro) Then
                                        If CDbl(sTipoRegistro) = 65 Then
                                            oSummTR65.Total = 1
                                        ElseIf CDbl(sTipoRegistro) = 90 Then
                                            oSummTR90.Total = 1
                                        End If

                                    End If

                                    LoadErr()
                                    oSummTR10.Total = 1
                                    oSummTR11.Total = 1
                                    CalculaResumo()
                                    MontaResultado()
                                Else
                                    PreValida = True

                                End If
                            End If
                        End If

                    End If

                End If

            End If


            ' The reader is closed here on the normal path and in the Catch on failure.
            srArquivo.Close()

        Catch ex As Exception
            If srArquivo IsNot Nothing Then srArquivo.Close()
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

    End Function

    ''' <summary>
    ''' Writes Resumo: for each record type, and for all types together, valid = Total − Rej − Adv,
    ''' plus the warning, rejection and total counts, followed by ParecerFinal. Rej and Adv count
    ''' lines, as filled by CalculaResumo, not individual errors. Example: ten 65 lines, two with a
    ''' rejection and one with only warnings, give QtdValidos 7, QtdAdvertencias 1 and QtdRejeitados
    ''' 2.
    ''' </summary>
    Private Sub MontaResultado()
        Try
            xwResultado.WriteStartElement("Resumo")
            xwResultado.WriteStartElement("Registros")

            xwResultado.WriteStartElement("TR10")
            xwResultado.WriteElementString("QtdValidos", CStr(oSummTR10.Total - oSummTR10.Rej - oSummTR10.Adv))
            xwResultado.WriteElementString("QtdAdvertencias", CStr(oSummTR10.Adv))
            xwResultado.WriteElementString("QtdRejeitados", CStr(oSummTR10.Rej))
            xwResultado.WriteElementString("Total", CStr(oSummTR10.Total))
            xwResultado.WriteEndElement()

            xwResultado.WriteStartElement("TR11")
            xwResultado.WriteElementString("QtdValidos", CStr(oSummTR11.Total - oSummTR11.Rej - oSummTR11.Adv))
            xwResultado.WriteElementString("QtdAdvertencias", CStr(oSummTR11.Adv))
            xwResultado.WriteElementString("QtdRejeitados", CStr(oSummTR11.Rej))
            xwResultado.WriteElementString("Total", CStr(oSummTR11.Total))
            xwResultado.WriteEndElement()

            xwResultado.WriteStartElement("TR65")
            xwResultado.WriteElementString("QtdValidos", CStr(oSummTR65.Total - oSummTR65.Rej - oSummTR65.Adv))
            xwResultado.WriteElementString("QtdAdvertencias", CStr(oSummTR65.Adv))
            xwResultado.WriteElementString("QtdRejeitados", CStr(oSummTR65.Rej))
            xwResultado.WriteElementString("Total", CStr(oSummTR65.Total))
            xwResultado.WriteEndElement()

            xwResultado.WriteStartElement("TR66")
            xwResultado.WriteElementString("QtdValidos", CStr(oSummTR66.Total - oSummTR66.Rej - oSummTR66.Adv))
            xwResultado.WriteElementString("QtdAdvertencias", CStr(oSummTR66.Adv))
            xwResultado.WriteElementString("QtdRejeitados", CStr(oSummTR66.Rej))
            xwResultado.WriteElementString("Total", CStr(oSummTR66.Total))
            xwResultado.WriteEndElement()


            xwResultado.WriteStartElement("TR90")
            xwResultado.WriteElementString("QtdValidos", CStr(oSummTR90.Total - oSummTR90.Rej - oSummTR90.Adv))
            xwResultado.WriteElementString("QtdAdvertencias", CStr(oSummTR90.Adv))
            xwResultado.WriteElementString("QtdRejeitados", CStr(oSummTR90.Rej))
            xwResultado.WriteElementString("Total", CStr(oSummTR90.Total))
            xwResultado.WriteEndElement()

            ' TotalTRs sums the five types in the same way; lines with any other type code appear
            ' in no count.
            xwResultado.WriteStartElement("TotalTRs")
            xwResultado.WriteElementString("QtdValidos", CStr((oSummTR10.Total - oSummTR10.Rej - oSummTR10.Adv) + (oSummTR11.Total - oSummTR11.Rej - oSummTR11.Adv) + (oSummTR65.Total - oSummTR65.Rej - oSummTR65.Adv) + (oSummTR66.Total - oSummTR66.Rej - oSummTR66.Adv) + (oSummTR90.Total - oSummTR90.Rej - oSummTR90.Adv)))
            xwResultado.WriteElementString("QtdAdvertencias", CStr((oSummTR10.Adv) + (oSummTR11.Adv) + (oSummTR65.Adv) + (oSummTR66.Adv) + (oSummTR90.Adv)))
            xwResultado.WriteElementString("QtdRejeitados", CStr((oSummTR10.Rej) + (oSummTR11.Rej) + (oSummTR65.Rej) + (oSummTR66.Rej) + (oSummTR90.Rej)))
            xwResultado.WriteElementString("Total", CStr((oSummTR10.Total) + (oSummTR11.Total) + (oSummTR65.Total) + (oSummTR66.Total) + (oSummTR90.Total)))
            xwResultado.WriteEndElement()

            xwResultado.WriteEndElement()

            xwResultado.WriteStartElement("ParecerFinal")

            ' The verdict code is 2 when any rejection was counted, 1 when only warnings were, and
            ' 0 otherwise; rejections take precedence.
            If GetRejSum() > 0 Then
                xwResultado.WriteElementString("ArquivoValido", "2")
                xwResultado.WriteElementString("SituacaoArquivo", "Arquivo possui registros rejeitados")
            ElseIf GetAdvSum() > 0 Then
                xwResultado.WriteElementString("ArquivoValido", "1")
                xwResultado.WriteElementString("SituacaoArquivo", "Arquivo possui advertências")

            Else
                xwResultado.WriteElementString("ArquivoValido", "0")
                xwResultado.WriteElementString("SituacaoArquivo", "Arquivo validado")
            End If

            xwResultado.WriteEndElement()


            ' Closes Resumo. The TEF root stays open for subFinalizaXMLResultado.
            xwResultado.WriteEndElement()

        Catch ex As Exception
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Criticas element with one Erro per recorded entry, from index 1 in recording order.
    ''' Each Erro holds the type label, the line, the message looked up in oErrTable by its code,
    ''' the severity and, when a field index is set, the field's name, start and length from
    ''' pFields. Nothing is written when the list is empty.
    ''' </summary>
    Private Sub LoadErr()
        Dim i As Integer
        Dim rej As Integer
        Dim adv As Integer

        rej = 0
        adv = 0

        Try
            If ErrorsCount > 0 Then
                xwResultado.WriteStartElement("Criticas")
                For i = 1 To ErrorsCount
                    System.Windows.Forms.Application.DoEvents()

                    ' Each entry's element is named Erro and contains a child also named Erro with
                    ' the message text, so readers must tell them apart by depth.
                    xwResultado.WriteStartElement("Erro")

                    xwResultado.WriteElementString("TR", pErro(i).TR)
                    xwResultado.WriteElementString("Linha", CStr(pErro(i).Record))
                    xwResultado.WriteElementString("Erro", oErrTable(pErro(i).Description))

                    Select Case pErro(i).Type
                        Case ERR_TYPE.Advertencia
                            xwResultado.WriteElementString("TipoErro", "Advertência")
                            Inc(adv, 1)
                        Case ERR_TYPE.Rejeicao
                            xwResultado.WriteElementString("TipoErro", "Rejeição")
                            Inc(rej, 1)


                    End Select

                    ' IndexField 0 means the error concerns the whole line, so no Campo element is
                    ' written.
                    If pErro(i).IndexField > 0 Then
                        xwResultado.WriteStartElement("Campo")
                        xwResultado.WriteElementString("Denominacao", pFields(pErro(i).IndexField).Denominacao)
                        xwResultado.WriteElementString("Posicao", CStr(pFields(pErro(i).IndexField).PosIni))
                        xwResultado.WriteElementString("Tamanho", CStr(pFields(pErro(i).IndexField).Tamanho))
                        xwResultado.WriteEndElement()
                    End If


                    xwResultado.WriteEndElement()

                    'checka o num max de criticas 

                    If glNumCriticas > 0 Then
                        ' The counter covers both severities. With the 3000 set by
                        ' ValidaAquivoTEF, the 3000th entry is the last one written.
                        If (rej + adv) >= glNumCriticas Then
                            Exit For
                        End If

                    End If

                Next

                xwResultado.WriteEndElement()
            End If

        Catch ex As Exception
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try
    End Sub

    'registra os erros no log corrente
    Private Function AddErr(ByRef pRegistro As Integer, ByRef pNumero As Short, ByRef pTipo As ERR_TYPE, ByRef pDescricao As Short, ByRef pTR As String, ByRef pRow As String, Optional ByRef pIndex As Byte = 0) As Boolean
        ' Appends one entry to pErro at the next mPonteiro index with the line, severity, message
        ' code, type label and field index; pNumero and pRow appear only in the failure log.
        ' Warnings are dropped before anything is counted or stored. Rejections are always counted
        ' in mCountRej, but beyond 30000 they are no longer stored.
        Dim s As String
        Try

            'advertencias nao sao registradas
            If ERR_TYPE.Advertencia = pTipo Then
                Exit Function
            End If

            Select Case pTipo
                Case ERR_TYPE.Rejeicao
                    Inc(mCountRej, 1)

                    'checka o numero maximo de erros p/ rejeicao
                    If mCountRej > 30000 Then
                        Exit Function
                    End If

            End Select

            ' mPonteiro is pre-incremented, so slot 0 is never used. When it reaches a multiple of
            ' 175000 the array grows by 175000 before the write; for example, at 175000 it is
            ' resized to indexes 0 to 350000.
            Inc(mPonteiro, 1)
            If ((mPonteiro Mod 175000) = 0) Then
                ReDim Preserve pErro(mPonteiro + 175000)
            End If

            pErro(mPonteiro).Record = pRegistro
            pErro(mPonteiro).Type = pTipo
            pErro(mPonteiro).Description = pDescricao
            pErro(mPonteiro).TR = pTR

            pErro(mPonteiro).IndexField = pIndex

        Catch ex As Exception
            AddErr = False
            s = "pRegistro=" & CStr(pRegistro) & vbNewLine & _
                    "pNumero=" & CStr(pNumero) & vbNewLine & _
                    "pTipo=" & CStr(pTipo) & vbNewLine & _
                    "pDescricao=" & CStr(pDescricao) & vbNewLine & _
                    "pTR=" & pTR & vbNewLine & _
                    "pRow=" & pRow & vbNewLine & _
                    "pIndex=" & CStr(pIndex)

            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", s, Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' True once AddErr has stored at least one entry.
    ''' </summary>
    Private Function HasError() As Boolean
        HasError = (mPonteiro > 0)
    End Function

    ''' <summary>
    ''' Returns the warning counter only after at least one entry has been stored, and 0 otherwise.
    ''' </summary>
    Private Function GetAdvSum() As Integer
        If mPonteiro > 0 Then
            GetAdvSum = mCountAdv
        End If
    End Function

    ''' <summary>
    ''' Same rule for rejections. PreValida uses the result as a Boolean and ArquivoValido compares
    ''' it with 0, so any stored rejection makes the file invalid.
    ''' </summary>
    Private Function GetRejSum() As Integer
        If mPonteiro > 0 Then
            GetRejSum = mCountRej
        End If
    End Function

    ''' <summary>
    ''' Checks a line's fields against the layout table pFields, using the slice of indexes that
    ''' belongs to its type: 1–13 for 10, 14–21 for 11, 22–36 for 65, 37–42 for 66 and 43–52 for 90.
    ''' It returns False when a field fails and that field's ErrType is Rejeicao. Failures on other
    ''' fields are still passed to AddErr but do not change the result.
    ''' </summary>
    Private Function ValidaLinha(ByRef Value As String, ByRef Tipo As String, ByRef Rec As Integer) As Boolean
        Dim bContinua As Boolean
        Dim bInit As Byte
        Dim bEnd As Byte
        Dim i As Byte
        Dim oCampo As String
        Dim oValue As String

        Try

            'determina a massa cinzenta para iniciar a valizacao
            ValidaLinha = True

            Select Case Tipo
                Case "10"
                    bInit = 1
                    bEnd = 13
                Case "11"
                    bInit = 14
                    bEnd = 21
                Case "65"
                    bInit = 22
                    bEnd = 36
                Case "66"
                    bInit = 37
                    bEnd = 42
                Case "90"
                    bInit = 43
                    bEnd = 52

            End Select

            For i = bInit To bEnd
                bContinua = False
                System.Windows.Forms.Application.DoEvents()
                ' Disabled fields are skipped entirely. Each field is cut from the line by its
                ' start and length; for example, PosIni 3 and Tamanho 14 give the 14 characters
                ' from position 3.
                If Not pFields(i).Disabled Then

                    oCampo = pFields(i).Denominacao
                    oValue = Mid(Value, pFields(i).PosIni, pFields(i).Tamanho)


                    'CASO tenha conteudo fixo, checka o conteudo fixo
                    If Trim(pFields(i).ConteudoFixo) <> "" Then
                        If pFields(i).ConteudoFixo <> oValue Then
                            'conteudo fixo invalido = 36
                            Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 36, Tipo, Value, i)
                            bContinua = True

                        End If

                    Else
                        'se nao tiver conteudo fixo, checka a formatacao
                        Select Case pFields(i).Formato
                                'checka os campos numericos , caso a linha nao tenha sido rejeitada
                            Case FIELD_FORMAT.Numerico
                                'ok tipo numerico

                                If Not IsNumeric(oValue) Or InStr(1, oValue, " ") > 0 Then
                                    'eh preciso checar se contem brancos no numerico
                                    'Brancos em campos numericos = 62
                                    Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 62, Tipo, Value, i)
                                    bContinua = True
                                Else

                                    'se obrigatorio existir
                                    If pFields(i).Obrigatorio Then
                                        ' Numeric fields must be numeric with no spaces. A numeric
                                        ' zero counts as missing only when the field is
                                        ' obligatory, and the domain is checked only when nothing
                                        ' has failed so far.
                                        If Val(oValue) = 0 Then
                                            'campo obrigatorio nao informado 17
                                            Call AddErr(Rec, 0, pFields(i).ErrType, 17, Tipo, Value, i)
                                            bContinua = True
                                        End If

                                    End If
                                    'se tem dominio, checka os valores validos
                                    'se o campo tem conteudo
                                    If Not bContinua And pFields(i).HasDomain Then


                                        If Not CheckDomain(i, oValue) Then
                                            Call AddErr(Rec, 0, pFields(i).ErrType, 38, Tipo, Value, i)
                                            bContinua = True
                                        End If


                                    End If
                                End If
                            Case FIELD_FORMAT.alpha
                                ' Alpha fields may not start with a space unless they are entirely
                                ' blank, and an obligatory field may not be blank. The domain is
                                ' checked only if both tests passed.
                                If Left(oValue, 1) = " " And Trim(oValue) <> "" Then
                                    'Campo não pode iniciar com branco
                                    Call AddErr(Rec, 0, pFields(i).ErrType, 43, Tipo, Value, i)
                                    bContinua = True

                                End If

                                If pFields(i).Obrigatorio Then
                                    If Trim(oValue) = "" Then
                                        'campo obrigatorio nao informado 17
                                        Call AddErr(Rec, 0, pFields(i).ErrType, 17, Tipo, Value, i)
                                        bContinua = True
                                    End If
                                End If


                                'se o campo tem conteudo
                                If Not bContinua And pFields(i).HasDomain Then


                                    If Not CheckDomain(i, oValue) Then
                                        Call AddErr(Rec, 0, pFields(i).ErrType, 38, Tipo, Value, i)
                                        bContinua = True
                                    End If


                                ElseIf oCampo = "IE" And pFields(i).Tipo = 66 Then
                                    ' This branch runs when no domain check was made: an alpha
                                    ' field named IE in the 66 layout must be blank.
                                    If Trim(oValue) <> "" Then
                                        'valor deve ser zero pois no crea/auf nao serao usados
                                        'Campo deverá ser Zerado 47
                                        Call AddErr(Rec, 0, pFields(i).ErrType, 47, Tipo, Value, i)
                                        bContinua = True

                                    End If

                                End If


                            Case FIELD_FORMAT.Data

                                ' Dates must be numeric with no spaces, in YYYYMMDD form. A zero
                                ' counts as missing only on obligatory fields. On optional fields
                                ' a nonzero invalid date is only a warning, which AddErr drops.
                                If Not IsNumeric(oValue) Or InStr(1, oValue, " ") > 0 Then
                                    'verifica se contem brancos
                                    'Campo inconsistente 37
                                    Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 37, Tipo, Value, i)
                                    bContinua = True
                                Else


                                    'se obrigatorio existir
                                    If pFields(i).Obrigatorio Then
                                        If Val(oValue) = 0 Then
                                            'campo obrigatorio nao informado 17
                                            Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 17, Tipo, Value, i)
                                            bContinua = True
                                        Else


                                            'confere se a data eh válida

                                            If Not CheckDate(oValue, "YYYYMMDD") Then
                                                'A data informada não é válida 39
                                                Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 39, Tipo, Value, i)
                                                bContinua = True
                                            End If
                                        End If
                                    Else

                                        If Not Val(oValue) = 0 Then
                                            'confere se a data eh válida

                                            If Not CheckDate(oValue, "YYYYMMDD") Then
                                                'A data informada não é válida 39
                                                Call AddErr(Rec, 0, ERR_TYPE.Advertencia, 39, Tipo, Value, i)
                                            End If
                                        End If
                                    End If

                                End If

                            Case FIELD_FORMAT.CNPJ
                                'CASO seja CPF

                                If Left(oValue, 3) = "   " Then

                                    ' Three leading spaces select the CPF path: the trimmed value
                                    ' must be numeric and at least 11 characters long, and then
                                    ' CheckCPF validates it. Example: a 14-character field with
                                    ' three spaces and then 11 digits takes this path, while 14
                                    ' digits go to CheckCNPJ below.
                                    If Not IsNumeric(Trim(oValue)) Or Len(Trim(oValue)) < 11 Then
                                        'verifica se contem brancos
                                        'Campo inconsistente 37
                                        Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 37, Tipo, Value, i)
                                        bContinua = True

                                    Else
                                        'se obrigatorio existir
                                        If pFields(i).Obrigatorio Then
                                            If Val(oValue) = 0 Then
                                                'campo obrigatorio nao informado 17
                                                Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 17, Tipo, Value, i)
                                                bContinua = True
                                            Else
                                                'faz a consistencia do CPF

                                                If Not CheckCPF(Trim(oValue)) Then
                                                    'campo CNPJ invalido 40
                                                    Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 40, Tipo, Value, i)
                                                    bContinua = True
                                                End If

                                            End If
                                        Else
                                            If Not Val(oValue) = 0 Then
                                                'faz a consistencia do CPF

                                                If Not CheckCPF(oValue) Then
                                                    'campo CNPJ invalido 40
                                                    Call AddErr(Rec, 0, ERR_TYPE.Advertencia, 40, Tipo, Value, i)
                                                End If

                                            End If
                                        End If

                                    End If
                                Else

                                    ' Without the leading spaces, the whole field must be numeric
                                    ' with no spaces and pass CheckCNPJ. A zero counts as missing
                                    ' only when the field is obligatory, and on optional fields a
                                    ' failed check is only a warning.
                                    If Not IsNumeric(oValue) Or InStr(1, oValue, " ") > 0 Then
                                        'verifica se contem brancos
                                        'Campo inconsistente 37
                                        Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 37, Tipo, Value, i)
                                        bContinua = True
                                    Else
                                        'se obrigatorio existir
                                        If pFields(i).Obrigatorio Then
                                            If Val(oValue) = 0 Then
                                                'campo obrigatorio nao informado 17
                                                Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 17, Tipo, Value, i)
                                                bContinua = True
                                            Else
                                                'faz a consistencia do CNPJ

                                                If Not CheckCNPJ(oValue) Then
                                                    'campo CNPJ invalido 40
                                                    Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 40, Tipo, Value, i)
                                                    bContinua = True
                                                End If

                                            End If
                                        Else
                                            If Not Val(oValue) = 0 Then
                                                'faz a consistencia do CNPJ

                                                If Not CheckCNPJ(oValue) Then
                                                    'campo CNPJ invalido 40
                                                    Call AddErr(Rec, 0, ERR_TYPE.Advertencia, 40, Tipo, Value, i)
                                                End If

                                            End If
                                        End If

                                    End If

                                End If
                            Case FIELD_FORMAT.IE

                                'se obrigatorio existir
                                If pFields(i).Obrigatorio Then
                                    ' IE fields are checked with CheckIE against the UF of the
                                    ' first 65 line, not the header's UF. An obligatory IE must
                                    ' not be blank and is rejected when CheckIE returns 1 and its
                                    ' value is nonzero. A filled optional IE is rejected when
                                    ' CheckIE returns 1 or its value is zero.
                                    If Trim(oValue) = "" Then
                                        'campo obrigatorio nao informado 17
                                        Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 17, Tipo, Value, i)
                                        bContinua = True
                                    Else
                                        'faz a consistencia da IE


                                        If CheckIE(oValue, oFile.UFCGCTE) = 1 And Val(oValue) <> 0 Then
                                            'ie invalida 7
                                            Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 7, Tipo, Value, i)
                                            bContinua = True

                                        End If

                                    End If
                                Else
                                    If Trim(oValue) <> "" Then
                                        'faz a consistencia da IE

                                        If CheckIE(oValue, oFile.UFCGCTE) = 1 Or Val(oValue) = 0 Then
                                            'ie invalida 7
                                            Call AddErr(Rec, 0, ERR_TYPE.Rejeicao, 7, Tipo, Value, i)
                                            bContinua = True
                                        End If

                                    End If

                                End If
                        End Select
                    End If

                End If

                ' Only failures on fields whose ErrType is Rejeicao make the line invalid, even
                ' though several checks above always record a rejection.
                If bContinua And pFields(i).ErrType = ERR_TYPE.Rejeicao Then
                    ValidaLinha = False
                End If

            Next

        Catch ex As Exception
            Dim sAux As String = "Value=" & Value & vbNewLine & _
                                "Tipo=" & Tipo & vbNewLine & _
                                "Rec=" & CStr(Rec)
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", sAux, Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

    End Function
    Private Sub CalculaResumo()
        Dim i As Integer
        Dim n As Integer
        Dim bRejeicao As Boolean


        Try

            For i = 1 To ErrorsCount
                n = pErro(i).Record

                'faz um OR enquanto a mesma linha tem erros
                bRejeicao = bRejeicao Or (pErro(i).Type = ERR_TYPE.Rejeicao)

                ' The last entry always closes its group, since there is no next entry to compare
                ' with.
                If Not i = ErrorsCount Then


                    If Not pErro(i + 1).Record = n Then
                        If bRejeicao Then
                            Call AcumulaTR(pErro(i).TR, ERR_TYPE.Rejeicao)
                        Else
                            Call AcumulaTR(pErro(i).TR, ERR_TYPE.Advertencia)

                        End If
                        'proxima linha
                        bRejeicao = False
                    End If
                Else
                    If bRejeicao Then
                        Call AcumulaTR(pErro(i).TR, ERR_TYPE.Rejeicao)
                    Else
                        Call AcumulaTR(pErro(i).TR, ERR_TYPE.Advertencia)

                    End If
                End If

            Next
        Catch ex As Exception
            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one to the warning or rejection count of the matching type summary. Labels other than
    ''' the five known codes, such as the empty label of the missing-trailer error, are not counted
    ''' anywhere.
    ''' </summary>
    Private Sub AcumulaTR(ByRef pTR As String, ByRef pType As ERR_TYPE)
        Dim sAux As String

        Try

            If pType = ERR_TYPE.Advertencia Then
                Select Case pTR
                    Case "10"

                        Inc(oSummTR10.Adv, 1)
                    Case "11"

                        Inc(oSummTR11.Adv, 1)

                    Case "65"
                        Inc(oSummTR65.Adv, 1)

                    Case "66"
                        Inc(oSummTR66.Adv, 1)

                    Case "90"
                        Inc(oSummTR90.Adv, 1)

                End Select

            Else
                Select Case pTR
                    Case "10"
                        Inc(oSummTR10.Rej, 1)
                    Case "11"
                        Inc(oSummTR11.Rej, 1)

                    Case "65"
                        Inc(oSummTR65.Rej, 1)

                    Case "66"
                        Inc(oSummTR66.Rej, 1)

                    Case "90"
                        Inc(oSummTR90.Rej, 1)

                End Select

            End If
        Catch ex As Exception
            sAux = "pTR=" & pTR & vbNewLine & _
                    "pType=" & CStr(pType)

            Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", sAux, Err.Number, ex.Message, Err.Source, Erl)
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try


    End Sub

End Class
