''' <summary>
''' Runs a native DIMP validator on a text file named on the command line and reports how long it
''' took. The Load handler checks the four arguments and the file extension, then starts a
''' background thread running countup, which prints a counter every second. It then calls
''' ValidadorDIMP and aborts that thread afterward. Finally it prints the elapsed seconds and
''' closes, which ends Application.Run. The fields i and thread are shared between the handler and
''' countup.
''' </summary>
Public Class Module1
    Const svn_Module1 As String = "Pelletix Info. $Id: Module1.vb 8297 2019-08-05 23:17:26Z admin $"
    Dim i As Integer
    Dim thread As Threading.Thread

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New Module1())
    End Sub
    ''' <summary>
    ''' Loops with no exit condition, so it only stops when the thread is aborted.
    ''' </summary>
    Private Sub countup()
        i = 0
        Do
            Console.WriteLine("i = " & i)
            Threading.Thread.Sleep(1000)
            i = i + 1
        Loop
    End Sub
    Private Sub Module1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Index 0 holds the executable path, so a length of 5 means exactly four user arguments.
        Dim commandLineArgs() As String = System.Environment.GetCommandLineArgs()
        Dim tempoDeExecucao As Long
        Dim iTempo, fTempo As Date
        Dim aNomeArquivo As String = String.Empty
        Dim aNivelLog As String = String.Empty
        Dim aArquivoLog As String = String.Empty
        Dim aTamanhoMaximoArquivoLog As String = String.Empty
        Dim resultado As Integer
        Dim aPosExt As Integer
        Dim aNomeEntrada As String
        Dim aNomeXML As String

        '
        ' Verificando os nomes informados
        '
        If commandLineArgs.Length = 5 Then
            aNomeArquivo = commandLineArgs(1)
            aNivelLog = commandLineArgs(2)
            aArquivoLog = commandLineArgs(3)
            aTamanhoMaximoArquivoLog = commandLineArgs(4)
        Else
            Console.Error.WriteLine("ERRO: Faltou informar o nome do arquivo DIMP!")
            Environment.Exit(1)
            Return
        End If

        '
        ' Verificando a extensão do arquivo de entrada
        '
        aPosExt = aNomeArquivo.IndexOf(".txt")
        If aPosExt = -1 Then
            aPosExt = aNomeArquivo.IndexOf(".TXT")
            If aPosExt = -1 Then
                Console.Error.WriteLine("ERRO: A extensão do arquivo DIMP deve ser txt!")
                Environment.Exit(1)
                Return
            End If
        End If

        '
        ' Criando o nome do arquivo de saida
        '
        aNomeEntrada = aNomeArquivo.Substring(0, aPosExt)
        aNomeXML = aNomeEntrada & ".validacao.xml"

        resultado = 0
        thread = New Threading.Thread(AddressOf countup)
        thread.Start()
        iTempo = Now
        Try
            resultado = ValidadorDIMP(aNomeArquivo, aNivelLog, aArquivoLog, aTamanhoMaximoArquivoLog)
            fTempo = Now
            ' DateDiff counts whole-second boundaries crossed, so short runs can report 0 or 1.
            tempoDeExecucao = DateDiff(DateInterval.Second, iTempo, fTempo)
        Finally
            ' The counter stops even when the call throws, or its thread keeps the process alive.
            thread.Abort()
        End Try
        Console.WriteLine("Tempo transcorrido: " & tempoDeExecucao & " segundos.")
        Close()
    End Sub

    ''' <summary>
    ''' ExactSpelling looks up the entry point by exactly this name, and VBByRefStr passes each ANSI
    ''' string by reference so native changes are copied back.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("ValidadorDIMP.dll", EntryPoint:="ValidadorDIMP", ExactSpelling:=True, SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention:=System.Runtime.InteropServices.CallingConvention.Winapi)> _
    Public Shared Function ValidadorDIMP(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef NomeArquivo As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef NivelLog As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef ArqLog As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef TamArqLog As String) As Integer
    End Function

End Class
