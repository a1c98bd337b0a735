' Shared helpers for a validation program: date, CNPJ and CPF check-digit checks, reversible text
' encoding, line counting and version strings. Errors are gathered as XML into the module-wide
' sbErro through xwErro. subInicializaXMLErros must run before any RegistraErro call, and
' subFinalizaXMLErros must run after the last one. Most helpers catch exceptions, pass the method
' name and inputs to RegistraErro, then throw an ApplicationException built from the original
' message.
Imports System.Xml
Imports System.Text

Partial Module modMain

    ''' <summary>
    ''' Holds the error log text; it is complete only after subFinalizaXMLErros flushes xwErro.
    ''' </summary>
    Public sbErro As StringBuilder
    Public xwErro As XmlWriter
    Private Const sNomeClasse As String = "modMain"
    Declare Function CheckIE Lib "DllInscE32.dll" Alias "ConsisteInscricaoEstadual" (ByVal sInscricao_CGCTE As String, ByVal sUF As String) As Short
    Declare Function VersaoGerarMidiaTED Lib "GerarMidiaTED.dll" (ByRef sVersao As String, ByVal sParametro As String, ByVal iTamanho As Integer) As Integer

    ''' <summary>
    ''' Replaces any earlier log, opens the LOG_ERRO root and leaves it open so that each
    ''' RegistraErro call adds one child element.
    ''' </summary>
    Public Sub subInicializaXMLErros()
        Dim xwsErro As New XmlWriterSettings()
        xwsErro.Indent = True
        xwsErro.NewLineOnAttributes = True
        sbErro = New StringBuilder()
        xwErro = XmlWriter.Create(sbErro, xwsErro)
        xwErro.WriteStartDocument()
        xwErro.WriteStartElement("LOG_ERRO")
    End Sub

    ''' <summary>
    ''' Closes LOG_ERRO and flushes, so sbErro then holds the whole document; RegistraErro must not
    ''' be called after this.
    ''' </summary>
    Public Sub subFinalizaXMLErros()
        xwErro.WriteEndElement()
        xwErro.WriteEndDocument()
        xwErro.Flush()
    End Sub

    ''' <summary>
    ''' The date is built only by position (first 4 chars, chars 5-6, last 2), so sFormat serves
    ''' only the log text; "20240131" gives 2024-01-31, and input that is not a date returns the
    ''' default Date value.
    ''' </summary>
    Public Function MatchDate(ByVal sValue As String, ByVal sFormat As String) As Date
        Try
            Dim sData As String
            sData = Strings.Left(sValue, 4) & "-" & Mid(sValue, 5, 2) & "-" & Right(sValue, 2)
            If IsDate(sData) Then
                MatchDate = CDate(sData)
            End If
        Catch ex As Exception
            RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, , "sValue=" & sValue & vbCrLf & "sFormat=" & sFormat, Err.Number, ex.Message, Err.Source, Erl())
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' The day, month and year are found where their tokens sit in sFormat, whatever its case. For
    ''' "20240131" with "YYYYMMDD" the code builds "2024-01-31" and returns True. With no year
    ''' token, sData stays "" and the result is False.
    ''' </summary>
    Public Function CheckDate(ByVal sValue As String, ByVal sFormat As String) As Boolean
        Dim iPos1 As Short, iLen As Short, sData As String
        sData = ""
        Try
            sFormat = LCase(sFormat)
            iPos1 = InStr(1, sFormat, "yyyy", CompareMethod.Binary)
            iLen = 4
            If iPos1 = 0 Then
                iPos1 = InStr(1, sFormat, "yy", CompareMethod.Binary)
                iLen = 2
            End If
            If iPos1 > 0 Then
                sData = Mid(sValue, iPos1, iLen)
                ' A two-digit year takes its century from DateSerial (00-29 as 2000-2029, 30-99 as
                ' 1930-1999), so the year checks below read four digits.
                If iLen = 2 And sData Like "##" Then sData = CStr(Year(DateSerial(CInt(sData), 1, 1)))
                iPos1 = InStr(1, sFormat, "mm", CompareMethod.Binary)
                If iPos1 > 0 Then
                    sData = sData & "-" & Mid(sValue, iPos1, 2)
                    iPos1 = InStr(1, sFormat, "dd", CompareMethod.Binary)
                    If iPos1 > 0 Then sData = sData & "-" & Mid(sValue, iPos1, 2)
                    'Se sequer os primeiros 4 toques forem numeric, não é data CHECKADA
                    If Not IsNumeric(Left(sData, 4)) Then GoTo exit_function
                    ' Years before 1900 jump past the assignment, so the function returns its
                    ' default False.
                    If CShort(Left(sData, 4)) < 1900 Then GoTo exit_function
                End If
            End If
            CheckDate = IsDate(sData)
        Catch ex As Exception
            RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, , "sValue=" & sValue & vbCrLf & "sFormat=" & sFormat, Err.Number, ex.Message, Err.Source, Erl())
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

exit_function:
    End Function

    ''' <summary>
    ''' Shorter input is left-padded with zeros to 14 digits. The first 12 digits are weighted
    ''' 5..2,9..2 for the first check digit, then 6..2,9..2 plus 2 times d1 for the second. A
    ''' non-digit makes CShort throw, which is logged and rethrown.
    ''' </summary>
    Public Function CheckCNPJ(ByVal Value As String) As Boolean
        Dim Tam As Short, c As Double
        Dim n(12) As Short, i As Short
        Dim d1 As Short, d2 As Short
        Try 'Validação do CNPJ
            Value = Value.PadLeft(14, "0"c)
            For i = 1 To 12
                n(i) = CShort(Mid$(Value, i, 1))
            Next
            c = 5 * n(1) + 4 * n(2) + 3 * n(3) + 2 * n(4) + 9 * n(5) + 8 * n(6) + 7 * n(7) + 6 * n(8) + 5 * n(9) + 4 * n(10) + 3 * n(11) + 2 * n(12)
            d1 = c Mod 11
            ' A remainder of 0 or 1 gives check digit 0; otherwise the digit is 11 minus the
            ' remainder.
            If d1 = 0 Or d1 = 1 Then d1 = 0 Else d1 = 11 - d1
            c = 6 * n(1) + 5 * n(2) + 4 * n(3) + 3 * n(4) + 2 * n(5) + 9 * n(6) + 8 * n(7) + 7 * n(8) + 6 * n(9) + 5 * n(10) + 4 * n(11) + 3 * n(12) + 2 * d1
            d2 = c Mod 11
            If d2 = 1 Or d2 = 0 Then d2 = 0 Else d2 = 11 - d2
            ' The digit sum is only used to reject an all-zero base, which would otherwise pass
            ' with check digits 00.
            c = n(1) + n(2) + n(3) + n(4) + n(5) + n(6) + n(7) + n(8) + n(9) + n(10) + n(11) + n(12)
            If d1 <> CShort(Mid$(Value, 13, 1)) Or d2 <> CShort(Mid$(Value, 14, 1)) Or c = 0 Then CheckCNPJ = False Else CheckCNPJ = True
            Exit Function
        Catch ex As Exception
            RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, , "Value=" & Value, Err.Number, ex.Message, Err.Source, Erl())
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Only exactly 11 characters are checked; Val turns a non-digit into 0 rather than failing.
    ''' Example: "11144477735" has weighted sum 162, remainder 8, first digit 3, then sum 204,
    ''' remainder 6, second digit 5, so it passes.
    ''' </summary>
    Public Function CheckCPF(ByRef CPF As String) As Boolean
        Dim soma As Short, i As Short, DV As Short
        If Len(CPF) <> 11 Then
            CheckCPF = False
            Exit Function
        End If

        soma = 0
        For i = 1 To 9
            soma = soma + Val(Mid(CPF, i, 1)) * (11 - i)
        Next i

        ' This is 11 minus soma Mod 11; results 10 and 11 map to 0.
        DV = 11 - (soma - Int(soma / 11) * 11)
        If DV = 10 Or DV = 11 Then DV = 0

        If DV <> Val(Mid(CPF, 10, 1)) Then
            CheckCPF = False
            Exit Function
        End If

        soma = 0
        For i = 1 To 10
            soma = soma + Val(Mid(CPF, i, 1)) * (12 - i)
        Next i

        DV = 11 - (soma - Int(soma / 11) * 11)
        If DV = 10 Or DV = 11 Then DV = 0

        If DV <> Val(Mid(CPF, 11, 1)) Then
            CheckCPF = False
            Exit Function
        End If

        CheckCPF = True
    End Function

    ''' <summary>
    ''' The key is the decimal text of each password character code, so "A" gives "65". Each input
    ''' character is XORed with the next key character's code, cycling, and written as two hex
    ''' digits. For example "AB" with "A" gives 65 Xor 54 = 119 and 66 Xor 53 = 119, so the result
    ''' is "7777".
    ''' </summary>
    Function Encrypt(ByRef Strg As String, ByRef Password As String) As String
        On Error Resume Next
        Dim hstrg As String, criptografado As String
        Dim pwd As String, chave As Short
        Dim i As Short, j As Short, cypher As Short, character As Short
        hstrg = ""
        criptografado = ""
        pwd = ""
        j = 1
        For i = 1 To Len(Password)
            pwd = pwd & Asc(Mid(Password, i, 1))
        Next i
        For i = 1 To Len(Strg)
            chave = Asc(Mid(pwd, j, 1))
            j = j + 1
            If j > Len(pwd) Then j = 1
            character = Asc(Mid(Strg, i, 1))
            cypher = chave Xor character
            hstrg = Hex(cypher)
            If Len(hstrg) < 2 Then
                hstrg = "0" & hstrg
            End If
            criptografado = criptografado & hstrg
        Next i
        Encrypt = criptografado
    End Function

    ''' <summary>
    ''' This reverses Encrypt by reading two hex digits per character and applying the same cycling
    ''' key, so the same password must be used.
    ''' </summary>
    Function Decrypt(ByRef Strg As String, ByRef Password As String) As String
        On Error Resume Next
        Dim hstrg As String
        Dim descriptografado As String
        Dim pwd As String, chave As Short, i As Short
        Dim j As Short, cypher As Short, character As Short
        hstrg = ""
        descriptografado = ""
        pwd = ""
        j = 1
        For i = 1 To Len(Password)
            pwd = pwd & Asc(Mid(Password, i, 1))
        Next i
        For i = 1 To Len(Strg) Step 2
            chave = Asc(Mid(pwd, j, 1))
            j = j + 1
            If j > Len(pwd) Then j = 1
            hstrg = Mid(Strg, i, 2)
            cypher = CShort(Val("&H" & hstrg))
            character = chave Xor cypher
            descriptografado = descriptografado & Chr(character)
        Next i
        Decrypt = descriptografado
    End Function


    ''' <summary>
    ''' Counts the lines by reading each one with LineInput until EOF; an empty file gives 0.
    ''' </summary>
    Public Function TextFileRowCount(ByRef pFilePath As String) As Integer
        Dim iCount As Integer
        Dim sLine As String
        Try
            Dim x As Short
            x = FreeFile()
            FileOpen(x, pFilePath, OpenMode.Input, OpenAccess.Read)
            iCount = 0
            While EOF(x) = False
                iCount = iCount + 1
                sLine = LineInput(x)
            End While
            FileClose(x)
        Catch ex As Exception
            RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, , "pFilePath=" & pFilePath, Err.Number, ex.Message, Err.Source, Erl())
            Throw New System.ApplicationException(ex.Message, ex.InnerException)
        End Try

        TextFileRowCount = iCount
    End Function

    ''' <summary>
    ''' A length that is an exact multiple of 128 is taken as fixed 128-byte rows, so 1280 bytes
    ''' gives 10. Any other length falls back to reading the lines. Errors are logged but not
    ''' rethrown, so the function returns 0.
    ''' </summary>
    Public Function TextFileRowCountFSO(ByRef pFilePath As String) As Integer
        Try
            TextFileRowCountFSO = FileLen(pFilePath) / 128
            If FileLen(pFilePath) Mod 128 <> 0 Then TextFileRowCountFSO = TextFileRowCount(pFilePath)
        Catch ex As Exception
            RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, , "pFilePath=" & pFilePath, Err.Number, ex.Message, Err.Source, Erl())
        End Try
    End Function

    Public Sub Inc(ByRef Var As Integer, Optional ByRef Value As Short = 1)
        Var = Var + Value
    End Sub

    Public Function GetVersionApp() As String
        ' Uses the Revision part, while GetBuild uses the Build part.
        GetVersionApp = "Versão " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function


    Public Function GetBuild() As String
        GetBuild = "Build " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build
    End Function

    Public Function GetVersionGM() As String
        On Error Resume Next
        Dim sOutput As String
        sOutput = ""
        ' The string is passed by reference with a size of 1000, and its trimmed text is used only
        ' when the call returns 0. Any other return leaves the result Nothing, and a call error
        ' returns its description.
        If VersaoGerarMidiaTED(sOutput, "", 1000) = 0 Then GetVersionGM = Trim(sOutput)
        If Err.Number <> 0 Then GetVersionGM = Err.Description
    End Function


    ''' <summary>
    ''' Builds one multi-line entry with the time, version and qualified routine name. Empty or zero
    ''' fields are left out, and a generic message stands in when an error number is given without a
    ''' message. psMetodoRotina becomes the XML element name, so it must be a valid XML name.
    ''' </summary>
    Public Sub RegistraErro(ByRef psProjeto As String, ByRef psClasseModulo As String, ByRef psMetodoRotina As String,
     Optional ByRef psMensagem As String = "", Optional ByRef psParametrosEntrada As String = "",
    Optional ByRef plErroNro As Integer = 0, Optional ByRef psErroDescricao As String = "",
    Optional ByRef psErroOrigem As String = "", Optional ByRef plErroLinha As Integer = 0)

        Dim sLogRow As String
        sLogRow = "Data e Hora:" & FormatDateTime(Now(), DateFormat.GeneralDate) & vbCrLf & "Versão:" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & vbCrLf & "Rotina:" & psProjeto & "." & psClasseModulo & "." & psMetodoRotina & vbCrLf & IIf(psMensagem = "", IIf(plErroNro = 0, "", "Mensagem:Um erro ocorreu na execução desta rotina." & vbCrLf), "Mensagem:" & psMensagem & vbCrLf) & IIf(psParametrosEntrada = "", "", "Param Entr:" & psParametrosEntrada & vbCrLf) & IIf(plErroNro = 0, "", "Erro Nro:" & plErroNro & vbCrLf) & IIf(psErroDescricao = "", "", "Erro Desc:" & psErroDescricao & vbCrLf) & IIf(psErroOrigem = "", "", "Erro Orig:" & psErroOrigem & vbCrLf) & IIf(plErroLinha = 0, "", "Erro Linha:" & plErroLinha & vbCrLf)
        xwErro.WriteElementString(psMetodoRotina, sLogRow)
    End Sub

    ''' <summary>
    ''' Finds the remainder by repeated subtraction, so 17 and 5 give 2; a dValor already below
    ''' dDivisor is returned unchanged.
    ''' </summary>
    Public Function Resto(ByRef dValor As Double, ByRef dDivisor As Double) As Double
        Resto = dValor
        While Resto >= dDivisor
            Resto = (Resto - dDivisor)
        End While
    End Function


End Module
