' Holds the shared tables and state for checking a fixed-width record file that has record types
' 10, 11, 65, 66 and 90. LoadTR fills pFields with the layout of every field, LoadDomains fills
' mDomain with the allowed values for some of those fields, and LoadErrTable fills oErrTable with
' the message texts. CheckDomain answers whether a value is allowed for a field number, and
' AddErrTable appends further messages to oErrTable and returns their codes. The three Load
' routines must run before CheckDomain or AddErrTable give meaningful answers. Error counters,
' per-type summaries and the current record 10 and 11 snapshots are public module fields that
' other code reads and writes.
#Region "Imports"

Imports Microsoft.VisualBasic.FileIO

#End Region

Module modDec
	'****************************************************
	'* PROPOSITO..: Declaracao de variaveis do projeto
	'* DATA.......: 29-11-2005
	'****************************************************

#Region "Constantes"

	''' <summary>
	''' Passed as the class name to RegistraErro in every Catch block of this module, so logged
	''' errors can be traced back here.
	''' </summary>
	Private Const sNomeClasse As String = "modDec"

#End Region

#Region "Enumeracoes"

	''' <summary>
	''' Severity of a finding. Each pFields entry picks one through ErrType, and TYP_SUMMARY keeps
	''' separate Adv and Rej counts for the two values.
	''' </summary>
	Enum ERR_TYPE
		Advertencia = 1
		Rejeicao = 2
	End Enum
	''' <summary>
	''' Kind of content a field holds. Each pFields entry carries one in Formato, and CNPJ and IE
	''' are separate values from plain Numerico and alpha.
	''' </summary>
	Enum FIELD_FORMAT
		Numerico = 1
		alpha = 2
		Data = 3
		CNPJ = 4
		IE = 5
	End Enum

#End Region

#Region "Types"

	''' <summary>
	''' One reported finding. Description is a Short, the same type that AddErrTable returns as an
	''' oErrTable index. IndexField is a Byte, the same type CheckDomain takes as a pFields field
	''' number; the largest number used, 52, fits in a Byte.
	''' </summary>
	Structure TYP_ERR
		Dim Record As Integer
		Dim Type As ERR_TYPE
		Dim Description As Short
		Dim TR As String
		Dim IndexField As Byte
	End Structure
	''' <summary>
	''' Layout of one field in a fixed-width record. PosIni and PosFim are 1-based and inclusive, so
	''' Tamanho equals PosFim - PosIni + 1. For example, CNPJ/MF runs from 3 to 16, giving 14.
	''' LoadTR never sets Key; the index of the entry in pFields is the field number that mDomain
	''' keys refer to.
	''' </summary>
	Structure TYP_FIELD
		Dim Key As Short
		Dim Tipo As String  'tipo do registro
		Dim Denominacao As String
		''' <summary>
		''' An empty string means the field has no fixed content. Otherwise it holds the exact text
		''' expected, for example "10" for the type field of record 10.
		''' </summary>
		Dim ConteudoFixo As String
		Dim Tamanho As Short
		Dim PosIni As Short
		Dim PosFim As Short
		Dim Formato As FIELD_FORMAT
		''' <summary>
		''' When True, mDomain holds entries whose Key equals this field's index in pFields. LoadTR
		''' sets it for fields 7, 12, 13, 27, 28, 30 and 35, and LoadDomains fills values for
		''' exactly those keys.
		''' </summary>
		Dim HasDomain As Boolean
		Dim Obrigatorio As Boolean
		''' <summary>
		''' LoadTR sets this to True for the record type field of each record (1, 14, 22, 37, 43)
		''' and for fields 17, 18, 44 and 45.
		''' </summary>
		Dim Disabled As Boolean
		Dim ErrType As ERR_TYPE
	End Structure
	''' <summary>
	''' One allowed value for one field. Key is the pFields index of that field, and a field may
	''' have many entries.
	''' </summary>
	Structure TYP_DOMAIN
		Dim Key As Short
		Dim Value As String
	End Structure

	''' <summary>
	''' Facts about the file under check, kept in the shared oFile field. This module only declares
	''' it and does not fill it.
	''' </summary>
	Structure TYP_FILE
		Dim RowsCount As Integer
		Dim Size As Double
		Dim CRC As String
		Dim DateTime As Date
		Dim PathName As String
		Dim PathNameMidia As String
		Dim UFCGCTE As String
		Dim UfIbge As Byte
		Dim UfMunIbge As Integer
	End Structure

	''' <summary>
	''' Per-record-type tally of warnings (Adv) and rejections (Rej), plus Total. One instance
	''' exists for each record type in the oSumm fields below.
	''' </summary>
	Structure TYP_SUMMARY
		Dim Adv As Integer
		Dim Rej As Integer
		Dim Total As Integer
	End Structure

	''' <summary>
	''' Record 10 cut at the positions of fields 2 to 13 in LoadTR. Value keeps the whole line.
	''' </summary>
	Structure TYP_TR10
		Dim Value As String
		Dim CNPJ As String
		Dim IE As String
		Dim NomeAdministradora As String
		Dim VersaoLayout As String
		Dim Municipio As String
		Dim UF As String
		Dim FAX As String
		Dim DataInicial As String
		Dim DataFinal As String
		Dim IDConvenio As String
		Dim IDNatOperacao As String
		Dim FinalidadeArquivo As String

		''' <summary>
		''' Cuts the line with Mid, which is 1-based and returns a shorter or empty string instead
		''' of failing when the line is too short. A truncated record therefore yields short or
		''' empty fields rather than an exception. The start and length pairs repeat PosIni and
		''' Tamanho of pFields 2 to 13, so a layout change has to be made in both places.
		''' </summary>
		Sub LSet(ByVal sLinha As String)
			Value = sLinha
			' Mid(sLinha, 3, 14) takes characters 3 to 16, the same span as pFields(02) with
			' PosIni 3 and Tamanho 14.
			CNPJ = Mid(sLinha, 3, 14)
			IE = Mid(sLinha, 17, 14)
			NomeAdministradora = Mid(sLinha, 31, 33)
			VersaoLayout = Mid(sLinha, 64, 2)
			Municipio = Mid(sLinha, 66, 30)
			UF = Mid(sLinha, 96, 2)
			FAX = Mid(sLinha, 98, 10)
			DataInicial = Mid(sLinha, 108, 8)
			DataFinal = Mid(sLinha, 116, 8)
			IDConvenio = Mid(sLinha, 124, 1)
			IDNatOperacao = Mid(sLinha, 125, 1)
			' Position 126 is the last character of record 10, which matches the 126-byte length
			' that message 51 requires.
			FinalidadeArquivo = Mid(sLinha, 126, 1)
		End Sub
	End Structure

	''' <summary>
	''' Record 11 with the fields 16 and 17 of LoadTR. Value keeps the whole line.
	''' </summary>
	Structure TYP_TR11
		Dim Value As String
		Dim Numero As String
		Dim Complemento As String

		''' <summary>
		''' Only two fields are cut here. Numero is Mid(37, 5), the span of pFields(16), and
		''' Complemento is Mid(42, 22), the span of pFields(17).
		''' </summary>
		Sub LSet(ByVal sLinha As String)
			Value = sLinha
			Numero = Mid(sLinha, 37, 5)
			Complemento = Mid(sLinha, 42, 22)
		End Sub
	End Structure

#End Region

	''' <summary>
	''' Bounds 0 to 52. LoadTR fills indexes 1 to 52 and leaves index 0 at its defaults. The ranges
	''' by record type are 1-13 for type 10, 14-21 for 11, 22-36 for 65, 37-42 for 66 and 43-52 for
	''' 90.
	''' </summary>
	Public pFields(52) As TYP_FIELD

	''' <summary>
	''' Bounds 0 to 76, and LoadDomains assigns every slot. CheckDomain scans the whole array, so
	''' the order of entries does not matter, but adding a value means raising this bound.
	''' </summary>
	Private mDomain(76) As TYP_DOMAIN
	''' <summary>
	''' Backing store for ErrorsCount. It is public, so writing it directly skips the counter reset
	''' that the property setter performs.
	''' </summary>
	Public mPonteiro As Integer
	Public INI_FILE As String
	Public glNumCriticas As Integer
	Public oFile As TYP_FILE
	''' <summary>
	''' Both variables are Integer, because in VB.NET one As clause covers every name in the list.
	''' They are set to zero together whenever ErrorsCount is set to 0.
	''' </summary>
	Public mCountAdv, mCountRej As Integer
	Public oSummTR10 As TYP_SUMMARY
	Public oSummTR11 As TYP_SUMMARY
	Public oSummTR65 As TYP_SUMMARY
	Public oSummTR66 As TYP_SUMMARY
	Public oSummTR90 As TYP_SUMMARY
	Public oTR10 As TYP_TR10
	Public oTR11 As TYP_TR11
	''' <summary>
	''' Message texts indexed by error code. LoadErrTable fills codes 0 to 63, and AddErrTable
	''' appends after the current upper bound.
	''' </summary>
	Public oErrTable() As String
	''' <summary>
	''' Setting the property to 0 is the way to restart a count, because that also zeroes mCountAdv
	''' and mCountRej. Any other value changes only mPonteiro and leaves the two counters as they
	''' were.
	''' </summary>
	Public Property ErrorsCount() As Integer
		Get
			Return mPonteiro
		End Get
		Set(ByVal value As Integer)
			mPonteiro = value
			If value = 0 Then
				mCountAdv = 0
				mCountRej = 0
			End If
		End Set
	End Property
	''' <summary>
	''' Array of findings. It is declared without bounds here, so it must be dimensioned before any
	''' element is written.
	''' </summary>
	Public pErro() As TYP_ERR
	Public gbValidandoArq As Boolean

	Public moFso As New FileSystemObject

	''' <summary>
	''' Fills pFields(1) to pFields(52) with the layout of every record type. Each type's block
	''' begins with a "Tipo do Registro" field at positions 1 to 2, whose ConteudoFixo is the type
	''' code itself. This must run before any code reads pFields, since the array holds only default
	''' values until then.
	''' </summary>
	Public Sub LoadTR()

		'carrega os campos no array pFields()
		Try
			'TR10
			pFields(01).Tipo = "10"
			' Fields 1 to 13 describe record 10, and their spans run without gaps from position 1
			' to 126.
			pFields(01).Denominacao = "Tipo do Registro"
			pFields(01).ConteudoFixo = "10"
			pFields(01).Tamanho = 2
			pFields(01).PosIni = 1
			pFields(01).PosFim = 2
			pFields(01).Formato = FIELD_FORMAT.Numerico
			pFields(01).HasDomain = False
			pFields(01).Obrigatorio = True
			pFields(01).Disabled = True
			pFields(01).ErrType = ERR_TYPE.Rejeicao

			pFields(02).Tipo = "10"
			pFields(02).Denominacao = "CNPJ/MF"
			' An empty ConteudoFixo means any content is accepted, subject only to format, domain
			' and mandatory rules.
			pFields(02).ConteudoFixo = ""
			pFields(02).Tamanho = 14
			pFields(02).PosIni = 3
			pFields(02).PosFim = 16
			pFields(02).Formato = FIELD_FORMAT.CNPJ
			pFields(02).HasDomain = False
			pFields(02).Obrigatorio = True
			pFields(02).Disabled = False
			pFields(02).ErrType = ERR_TYPE.Rejeicao

			pFields(03).Tipo = "10"
			pFields(03).Denominacao = "IE"
			pFields(03).ConteudoFixo = ""
			pFields(03).Tamanho = 14
			pFields(03).PosIni = 17
			pFields(03).PosFim = 30
			pFields(03).Formato = FIELD_FORMAT.alpha
			pFields(03).HasDomain = False
			pFields(03).Obrigatorio = False
			pFields(03).Disabled = False
			pFields(03).ErrType = ERR_TYPE.Rejeicao

			pFields(04).Tipo = "10"
			pFields(04).Denominacao = "Nome da Administradora"
			pFields(04).ConteudoFixo = ""
			pFields(04).Tamanho = 33
			pFields(04).PosIni = 31
			pFields(04).PosFim = 63
			pFields(04).Formato = FIELD_FORMAT.alpha
			pFields(04).HasDomain = False
			pFields(04).Obrigatorio = True
			pFields(04).Disabled = False
			pFields(04).ErrType = ERR_TYPE.Rejeicao

			pFields(05).Tipo = "10"
			pFields(05).Denominacao = "Versão do Layout"
			' The layout version is a fixed value: the two characters at 64 to 65 must be exactly
			' "03".
			pFields(05).ConteudoFixo = "03"
			pFields(05).Tamanho = 2
			pFields(05).PosIni = 64
			pFields(05).PosFim = 65
			pFields(05).Formato = FIELD_FORMAT.Numerico
			pFields(05).HasDomain = False
			pFields(05).Obrigatorio = True
			pFields(05).Disabled = False
			pFields(05).ErrType = ERR_TYPE.Rejeicao

			pFields(06).Tipo = "10"
			pFields(06).Denominacao = "Município"
			pFields(06).ConteudoFixo = ""
			pFields(06).Tamanho = 30
			pFields(06).PosIni = 66
			pFields(06).PosFim = 95
			pFields(06).Formato = FIELD_FORMAT.alpha
			pFields(06).HasDomain = False
			pFields(06).Obrigatorio = True
			pFields(06).Disabled = False
			pFields(06).ErrType = ERR_TYPE.Rejeicao

			pFields(07).Tipo = "10"
			pFields(07).Denominacao = "Unidade da Federação"
			pFields(07).ConteudoFixo = ""
			pFields(07).Tamanho = 2
			pFields(07).PosIni = 96
			pFields(07).PosFim = 97
			pFields(07).Formato = FIELD_FORMAT.alpha
			' This links the field to the mDomain entries with Key 7, which are the allowed UF
			' codes.
			pFields(07).HasDomain = True
			pFields(07).Obrigatorio = True
			pFields(07).Disabled = False
			pFields(07).ErrType = ERR_TYPE.Rejeicao

			pFields(08).Tipo = "10"
			pFields(08).Denominacao = "Fax"
			pFields(08).ConteudoFixo = ""
			pFields(08).Tamanho = 10
			pFields(08).PosIni = 98
			pFields(08).PosFim = 107
			pFields(08).Formato = FIELD_FORMAT.Numerico
			pFields(08).HasDomain = False
			pFields(08).Obrigatorio = False
			pFields(08).Disabled = False
			pFields(08).ErrType = ERR_TYPE.Rejeicao

			pFields(09).Tipo = "10"
			pFields(09).Denominacao = "Data Inicial"
			pFields(09).ConteudoFixo = ""
			pFields(09).Tamanho = 8
			pFields(09).PosIni = 108
			pFields(09).PosFim = 115
			pFields(09).Formato = FIELD_FORMAT.Data
			pFields(09).HasDomain = False
			pFields(09).Obrigatorio = True
			pFields(09).Disabled = False
			pFields(09).ErrType = ERR_TYPE.Rejeicao

			pFields(10).Tipo = "10"
			pFields(10).Denominacao = "Data Final"
			pFields(10).ConteudoFixo = ""
			pFields(10).Tamanho = 8
			pFields(10).PosIni = 116
			pFields(10).PosFim = 123
			pFields(10).Formato = FIELD_FORMAT.Data
			pFields(10).HasDomain = False
			pFields(10).Obrigatorio = True
			pFields(10).Disabled = False
			pFields(10).ErrType = ERR_TYPE.Rejeicao

			pFields(11).Tipo = "10"
			pFields(11).Denominacao = "Código Identificação do Convênio"
			' The field is both alpha and fixed, so only the single character "2" matches at
			' position 124.
			pFields(11).ConteudoFixo = "2"
			pFields(11).Tamanho = 1
			pFields(11).PosIni = 124
			pFields(11).PosFim = 124
			pFields(11).Formato = FIELD_FORMAT.alpha
			pFields(11).HasDomain = False
			pFields(11).Obrigatorio = True
			pFields(11).Disabled = False
			pFields(11).ErrType = ERR_TYPE.Rejeicao

			pFields(12).Tipo = "10"
			pFields(12).Denominacao = "Código Natureza das Operações"
			pFields(12).ConteudoFixo = ""
			pFields(12).Tamanho = 1
			pFields(12).PosIni = 125
			pFields(12).PosFim = 125
			pFields(12).Formato = FIELD_FORMAT.alpha
			pFields(12).HasDomain = True
			pFields(12).Obrigatorio = True
			pFields(12).Disabled = False
			pFields(12).ErrType = ERR_TYPE.Rejeicao

			pFields(13).Tipo = "10"
			pFields(13).Denominacao = "Código Finalidade do Arquivo"
			pFields(13).ConteudoFixo = ""
			pFields(13).Tamanho = 1
			pFields(13).PosIni = 126
			pFields(13).PosFim = 126
			pFields(13).Formato = FIELD_FORMAT.alpha
			pFields(13).HasDomain = True
			pFields(13).Obrigatorio = True
			pFields(13).Disabled = False
			pFields(13).ErrType = ERR_TYPE.Rejeicao

			'TR11
			pFields(14).Tipo = "11"
			' Record 11 starts at index 14, and its positions restart at 1 because each record is
			' its own line.
			pFields(14).Denominacao = "Tipo do Registro"
			pFields(14).ConteudoFixo = "11"
			pFields(14).Tamanho = 2
			pFields(14).PosIni = 1
			pFields(14).PosFim = 2
			pFields(14).Formato = FIELD_FORMAT.Numerico
			pFields(14).HasDomain = False
			pFields(14).Obrigatorio = True
			pFields(14).Disabled = True
			pFields(14).ErrType = ERR_TYPE.Rejeicao

			pFields(15).Tipo = "11"
			pFields(15).Denominacao = "Logradouro"
			pFields(15).ConteudoFixo = ""
			pFields(15).Tamanho = 34
			pFields(15).PosIni = 3
			pFields(15).PosFim = 36
			pFields(15).Formato = FIELD_FORMAT.alpha
			pFields(15).HasDomain = False
			pFields(15).Obrigatorio = True
			pFields(15).Disabled = False
			pFields(15).ErrType = ERR_TYPE.Rejeicao

			pFields(16).Tipo = "11"
			pFields(16).Denominacao = "Número"
			pFields(16).ConteudoFixo = ""
			pFields(16).Tamanho = 5
			pFields(16).PosIni = 37
			pFields(16).PosFim = 41
			pFields(16).Formato = FIELD_FORMAT.Numerico
			pFields(16).HasDomain = False
			pFields(16).Obrigatorio = False
			pFields(16).Disabled = False
			pFields(16).ErrType = ERR_TYPE.Rejeicao

			pFields(17).Tipo = "11"
			pFields(17).Denominacao = "Complemento do Logradouro"
			pFields(17).ConteudoFixo = ""
			pFields(17).Tamanho = 22
			pFields(17).PosIni = 42
			pFields(17).PosFim = 63
			pFields(17).Formato = FIELD_FORMAT.alpha
			pFields(17).HasDomain = False
			pFields(17).Obrigatorio = False
			' Fields 17 and 18 are optional, and they are also marked Disabled.
			pFields(17).Disabled = True
			pFields(17).ErrType = ERR_TYPE.Rejeicao

			pFields(18).Tipo = "11"
			pFields(18).Denominacao = "Bairro"
			pFields(18).ConteudoFixo = ""
			pFields(18).Tamanho = 15
			pFields(18).PosIni = 64
			pFields(18).PosFim = 78
			pFields(18).Formato = FIELD_FORMAT.alpha
			pFields(18).HasDomain = False
			pFields(18).Obrigatorio = False
			pFields(18).Disabled = True
			pFields(18).ErrType = ERR_TYPE.Rejeicao

			pFields(19).Tipo = "11"
			pFields(19).Denominacao = "CEP"
			pFields(19).ConteudoFixo = ""
			pFields(19).Tamanho = 8
			pFields(19).PosIni = 79
			pFields(19).PosFim = 86
			pFields(19).Formato = FIELD_FORMAT.Numerico
			pFields(19).HasDomain = False
			pFields(19).Obrigatorio = True
			pFields(19).Disabled = False
			pFields(19).ErrType = ERR_TYPE.Rejeicao

			pFields(20).Tipo = "11"
			pFields(20).Denominacao = "Nome do Contato"
			pFields(20).ConteudoFixo = ""
			pFields(20).Tamanho = 28
			pFields(20).PosIni = 87
			pFields(20).PosFim = 114
			pFields(20).Formato = FIELD_FORMAT.alpha
			pFields(20).HasDomain = False
			pFields(20).Obrigatorio = True
			pFields(20).Disabled = False
			pFields(20).ErrType = ERR_TYPE.Rejeicao

			pFields(21).Tipo = "11"
			pFields(21).Denominacao = "Telefone"
			pFields(21).ConteudoFixo = ""
			pFields(21).Tamanho = 12
			pFields(21).PosIni = 115
			' Field 21 ends at 126, so record 11 also spans 126 characters, which matches message
			' 53.
			pFields(21).PosFim = 126
			pFields(21).Formato = FIELD_FORMAT.Numerico
			pFields(21).HasDomain = False
			pFields(21).Obrigatorio = True
			pFields(21).Disabled = False
			pFields(21).ErrType = ERR_TYPE.Rejeicao

			'TR65
			pFields(22).Tipo = "65"
			' Record 65 uses indexes 22 to 36. Most of its fields have ErrType Rejeicao; 26, 30,
			' 31 and 34 use Advertencia.
			pFields(22).Denominacao = "Tipo do Registro"
			pFields(22).ConteudoFixo = "65"
			pFields(22).Tamanho = 2
			pFields(22).PosIni = 1
			pFields(22).PosFim = 2
			pFields(22).Formato = FIELD_FORMAT.Numerico
			pFields(22).HasDomain = False
			pFields(22).Obrigatorio = True
			pFields(22).Disabled = True
			pFields(22).ErrType = ERR_TYPE.Rejeicao

			pFields(23).Tipo = "65"
			pFields(23).Denominacao = "CNPJ/CPF"
			pFields(23).ConteudoFixo = ""
			pFields(23).Tamanho = 14
			pFields(23).PosIni = 3
			pFields(23).PosFim = 16
			pFields(23).Formato = FIELD_FORMAT.CNPJ
			pFields(23).HasDomain = False
			pFields(23).Obrigatorio = True
			pFields(23).Disabled = False
			pFields(23).ErrType = ERR_TYPE.Rejeicao

			pFields(24).Tipo = "65"
			pFields(24).Denominacao = "IE"
			pFields(24).ConteudoFixo = ""
			pFields(24).Tamanho = 14
			pFields(24).PosIni = 17
			pFields(24).PosFim = 30
			pFields(24).Formato = FIELD_FORMAT.alpha
			pFields(24).HasDomain = False
			pFields(24).Obrigatorio = False
			pFields(24).Disabled = False
			pFields(24).ErrType = ERR_TYPE.Rejeicao

			pFields(25).Tipo = "65"
			pFields(25).Denominacao = "Data da Operação"
			pFields(25).ConteudoFixo = ""
			pFields(25).Tamanho = 8
			pFields(25).PosIni = 31
			pFields(25).PosFim = 38
			pFields(25).Formato = FIELD_FORMAT.Data
			pFields(25).HasDomain = False
			pFields(25).Obrigatorio = True
			pFields(25).Disabled = False
			pFields(25).ErrType = ERR_TYPE.Rejeicao

			pFields(26).Tipo = "65"
			pFields(26).Denominacao = "Número do Documento"
			pFields(26).ConteudoFixo = ""
			pFields(26).Tamanho = 18
			pFields(26).PosIni = 39
			pFields(26).PosFim = 56
			pFields(26).Formato = FIELD_FORMAT.alpha
			pFields(26).HasDomain = False
			pFields(26).Obrigatorio = True
			pFields(26).Disabled = False
			' This is the first field in the table whose ErrType is Advertencia instead of
			' Rejeicao.
			pFields(26).ErrType = ERR_TYPE.Advertencia

			pFields(27).Tipo = "65"
			pFields(27).Denominacao = "Natureza da Operação"
			pFields(27).ConteudoFixo = ""
			pFields(27).Tamanho = 1
			pFields(27).PosIni = 57
			pFields(27).PosFim = 57
			pFields(27).Formato = FIELD_FORMAT.alpha
			pFields(27).HasDomain = True
			pFields(27).Obrigatorio = True
			pFields(27).Disabled = False
			pFields(27).ErrType = ERR_TYPE.Rejeicao

			pFields(28).Tipo = "65"
			pFields(28).Denominacao = "Tipo da Operação"
			pFields(28).ConteudoFixo = ""
			pFields(28).Tamanho = 1
			pFields(28).PosIni = 58
			pFields(28).PosFim = 58
			pFields(28).Formato = FIELD_FORMAT.alpha
			pFields(28).HasDomain = True
			pFields(28).Obrigatorio = True
			pFields(28).Disabled = False
			pFields(28).ErrType = ERR_TYPE.Rejeicao

			pFields(29).Tipo = "65"
			pFields(29).Denominacao = "Valor da Operação"
			pFields(29).ConteudoFixo = ""
			pFields(29).Tamanho = 13
			pFields(29).PosIni = 59
			pFields(29).PosFim = 71
			pFields(29).Formato = FIELD_FORMAT.Numerico
			pFields(29).HasDomain = False
			pFields(29).Obrigatorio = True
			pFields(29).Disabled = False
			pFields(29).ErrType = ERR_TYPE.Rejeicao

			pFields(30).Tipo = "65"
			pFields(30).Denominacao = "Modelo de Documento Fiscal"
			pFields(30).ConteudoFixo = ""
			pFields(30).Tamanho = 2
			pFields(30).PosIni = 72
			pFields(30).PosFim = 73
			pFields(30).Formato = FIELD_FORMAT.Numerico
			' This field has a domain but is not mandatory. mDomain includes "00" among the Key 30
			' values.
			pFields(30).HasDomain = True
			pFields(30).Obrigatorio = False
			pFields(30).Disabled = False
			pFields(30).ErrType = ERR_TYPE.Advertencia

			pFields(31).Tipo = "65"
			pFields(31).Denominacao = "Número do Documento Fiscal"
			pFields(31).ConteudoFixo = ""
			pFields(31).Tamanho = 10
			pFields(31).PosIni = 74
			pFields(31).PosFim = 83
			pFields(31).Formato = FIELD_FORMAT.Numerico
			pFields(31).HasDomain = False
			pFields(31).Obrigatorio = True
			pFields(31).Disabled = False
			pFields(31).ErrType = ERR_TYPE.Advertencia

			pFields(32).Tipo = "65"
			pFields(32).Denominacao = "CEP"
			pFields(32).ConteudoFixo = ""
			pFields(32).Tamanho = 8
			pFields(32).PosIni = 84
			pFields(32).PosFim = 91
			pFields(32).Formato = FIELD_FORMAT.Numerico
			pFields(32).HasDomain = False
			pFields(32).Obrigatorio = True
			pFields(32).Disabled = False
			pFields(32).ErrType = ERR_TYPE.Rejeicao

			pFields(33).Tipo = "65"
			pFields(33).Denominacao = "Número Lógico do Ponto de Venda"
			pFields(33).ConteudoFixo = ""
			pFields(33).Tamanho = 8
			pFields(33).PosIni = 92
			pFields(33).PosFim = 99
			pFields(33).Formato = FIELD_FORMAT.alpha
			pFields(33).HasDomain = False
			pFields(33).Obrigatorio = False
			pFields(33).Disabled = False
			pFields(33).ErrType = ERR_TYPE.Rejeicao

			pFields(34).Tipo = "65"
			pFields(34).Denominacao = "Brancos"
			pFields(34).ConteudoFixo = ""
			pFields(34).Tamanho = 4
			pFields(34).PosIni = 100
			pFields(34).PosFim = 103
			pFields(34).Formato = FIELD_FORMAT.alpha
			pFields(34).HasDomain = False
			pFields(34).Obrigatorio = False
			pFields(34).Disabled = False
			pFields(34).ErrType = ERR_TYPE.Advertencia

			pFields(35).Tipo = "65"
			pFields(35).Denominacao = "UF do contribuinte"
			pFields(35).ConteudoFixo = ""
			pFields(35).Tamanho = 2
			pFields(35).PosIni = 104
			pFields(35).PosFim = 105
			pFields(35).Formato = FIELD_FORMAT.alpha
			pFields(35).HasDomain = True
			pFields(35).Obrigatorio = False
			pFields(35).Disabled = False
			pFields(35).ErrType = ERR_TYPE.Rejeicao

			pFields(36).Tipo = "65"
			pFields(36).Denominacao = "Municipio IBGE"
			pFields(36).ConteudoFixo = ""
			pFields(36).Tamanho = 7
			pFields(36).PosIni = 106
			pFields(36).PosFim = 112
			pFields(36).Formato = FIELD_FORMAT.alpha
			pFields(36).HasDomain = False
			pFields(36).Obrigatorio = False
			pFields(36).Disabled = False
			pFields(36).ErrType = ERR_TYPE.Rejeicao

			'TR66
			pFields(37).Tipo = "66"
			' Record 66 uses indexes 37 to 42. Unlike the type fields of records 10, 11 and 65,
			' its type field has Obrigatorio set to False.
			pFields(37).Denominacao = "Tipo do Registro"
			pFields(37).ConteudoFixo = "66"
			pFields(37).Tamanho = 2
			pFields(37).PosIni = 1
			pFields(37).PosFim = 2
			pFields(37).Formato = FIELD_FORMAT.Numerico
			pFields(37).HasDomain = False
			pFields(37).Obrigatorio = False
			pFields(37).Disabled = True
			pFields(37).ErrType = ERR_TYPE.Rejeicao

			pFields(38).Tipo = "66"
			pFields(38).Denominacao = "CNPJ/CPF"
			pFields(38).ConteudoFixo = ""
			pFields(38).Tamanho = 14
			pFields(38).PosIni = 3
			pFields(38).PosFim = 16
			pFields(38).Formato = FIELD_FORMAT.CNPJ
			pFields(38).HasDomain = False
			pFields(38).Obrigatorio = True
			pFields(38).Disabled = False
			pFields(38).ErrType = ERR_TYPE.Rejeicao

			pFields(39).Tipo = "66"
			pFields(39).Denominacao = "IE"
			pFields(39).ConteudoFixo = ""
			pFields(39).Tamanho = 14
			pFields(39).PosIni = 17
			pFields(39).PosFim = 30
			pFields(39).Formato = FIELD_FORMAT.alpha
			pFields(39).HasDomain = False
			pFields(39).Obrigatorio = False
			pFields(39).Disabled = False
			pFields(39).ErrType = ERR_TYPE.Rejeicao

			pFields(40).Tipo = "66"
			pFields(40).Denominacao = "Período de Referência"
			pFields(40).ConteudoFixo = ""
			pFields(40).Tamanho = 6
			pFields(40).PosIni = 31
			pFields(40).PosFim = 36
			pFields(40).Formato = FIELD_FORMAT.Numerico
			pFields(40).HasDomain = False
			pFields(40).Obrigatorio = True
			pFields(40).Disabled = False
			pFields(40).ErrType = ERR_TYPE.Rejeicao

			pFields(41).Tipo = "66"
			pFields(41).Denominacao = "Montante de Cartão de Crédito"
			pFields(41).ConteudoFixo = ""
			pFields(41).Tamanho = 18
			pFields(41).PosIni = 37
			pFields(41).PosFim = 54
			pFields(41).Formato = FIELD_FORMAT.Numerico
			pFields(41).HasDomain = False
			pFields(41).Obrigatorio = False
			pFields(41).Disabled = False
			pFields(41).ErrType = ERR_TYPE.Rejeicao

			pFields(42).Tipo = "66"
			pFields(42).Denominacao = "Montante de Cartão de Débito"
			pFields(42).ConteudoFixo = ""
			pFields(42).Tamanho = 18
			pFields(42).PosIni = 55
			pFields(42).PosFim = 72
			pFields(42).Formato = FIELD_FORMAT.Numerico
			pFields(42).HasDomain = False
			pFields(42).Obrigatorio = False
			pFields(42).Disabled = False
			pFields(42).ErrType = ERR_TYPE.Rejeicao

			'TR90
			pFields(43).Tipo = "90"
			' Record 90 uses indexes 43 to 52. Its layout pairs a fixed type code with a 12-digit
			' count: 46/47 for "65", 48/49 for "66", and 50/51 for "99" with the overall total.
			pFields(43).Denominacao = "Tipo do Registro"
			pFields(43).ConteudoFixo = "90"
			pFields(43).Tamanho = 2
			pFields(43).PosIni = 1
			pFields(43).PosFim = 2
			pFields(43).Formato = FIELD_FORMAT.Numerico
			pFields(43).HasDomain = False
			pFields(43).Obrigatorio = False
			pFields(43).Disabled = True
			pFields(43).ErrType = ERR_TYPE.Rejeicao

			pFields(44).Tipo = "90"
			pFields(44).Denominacao = "CNPJ/MF"
			pFields(44).ConteudoFixo = ""
			pFields(44).Tamanho = 14
			pFields(44).PosIni = 3
			pFields(44).PosFim = 16
			pFields(44).Formato = FIELD_FORMAT.CNPJ
			pFields(44).HasDomain = False
			pFields(44).Obrigatorio = True
			pFields(44).Disabled = True
			pFields(44).ErrType = ERR_TYPE.Rejeicao

			pFields(45).Tipo = "90"
			pFields(45).Denominacao = "IE"
			pFields(45).ConteudoFixo = ""
			pFields(45).Tamanho = 14
			pFields(45).PosIni = 17
			pFields(45).PosFim = 30
			pFields(45).Formato = FIELD_FORMAT.IE
			pFields(45).HasDomain = False
			pFields(45).Obrigatorio = False
			pFields(45).Disabled = True
			pFields(45).ErrType = ERR_TYPE.Rejeicao

			pFields(46).Tipo = "90"
			pFields(46).Denominacao = "Tipo Registro Totalizado"
			' The expected content here is the type code being totalled, not the type of this
			' record.
			pFields(46).ConteudoFixo = "65"
			pFields(46).Tamanho = 2
			pFields(46).PosIni = 31
			pFields(46).PosFim = 32
			pFields(46).Formato = FIELD_FORMAT.Numerico
			pFields(46).HasDomain = False
			pFields(46).Obrigatorio = False
			pFields(46).Disabled = False
			pFields(46).ErrType = ERR_TYPE.Rejeicao

			pFields(47).Tipo = "90"
			pFields(47).Denominacao = "Total de Registros 65"
			pFields(47).ConteudoFixo = ""
			pFields(47).Tamanho = 12
			pFields(47).PosIni = 33
			pFields(47).PosFim = 44
			pFields(47).Formato = FIELD_FORMAT.Numerico
			pFields(47).HasDomain = False
			pFields(47).Obrigatorio = False
			pFields(47).Disabled = False
			pFields(47).ErrType = ERR_TYPE.Rejeicao

			pFields(48).Tipo = "90"
			pFields(48).Denominacao = "Tipo Registro Totalizado"
			pFields(48).ConteudoFixo = "66"
			pFields(48).Tamanho = 2
			pFields(48).PosIni = 45
			pFields(48).PosFim = 46
			pFields(48).Formato = FIELD_FORMAT.Numerico
			pFields(48).HasDomain = False
			pFields(48).Obrigatorio = False
			pFields(48).Disabled = False
			pFields(48).ErrType = ERR_TYPE.Rejeicao

			pFields(49).Tipo = "90"
			pFields(49).Denominacao = "Total de Registros 66"
			pFields(49).ConteudoFixo = ""
			pFields(49).Tamanho = 12
			pFields(49).PosIni = 47
			pFields(49).PosFim = 58
			pFields(49).Formato = FIELD_FORMAT.Numerico
			pFields(49).HasDomain = False
			pFields(49).Obrigatorio = False
			pFields(49).Disabled = False
			pFields(49).ErrType = ERR_TYPE.Rejeicao

			pFields(50).Tipo = "90"
			pFields(50).Denominacao = "Total Geral"
			pFields(50).ConteudoFixo = "99"
			pFields(50).Tamanho = 2
			pFields(50).PosIni = 59
			pFields(50).PosFim = 60
			pFields(50).Formato = FIELD_FORMAT.Numerico
			pFields(50).HasDomain = False
			pFields(50).Obrigatorio = False
			pFields(50).Disabled = False
			pFields(50).ErrType = ERR_TYPE.Rejeicao

			pFields(51).Tipo = "90"
			pFields(51).Denominacao = "Total de Registros"
			pFields(51).ConteudoFixo = ""
			pFields(51).Tamanho = 12
			pFields(51).PosIni = 61
			pFields(51).PosFim = 72
			pFields(51).Formato = FIELD_FORMAT.Numerico
			pFields(51).HasDomain = False
			pFields(51).Obrigatorio = False
			pFields(51).Disabled = False
			pFields(51).ErrType = ERR_TYPE.Rejeicao

			pFields(52).Tipo = "90"
			pFields(52).Denominacao = "Total de Registros 90"
			' The last character of record 90, at position 126, is fixed to "1".
			pFields(52).ConteudoFixo = "1"
			pFields(52).Tamanho = 1
			pFields(52).PosIni = 126
			pFields(52).PosFim = 126
			pFields(52).Formato = FIELD_FORMAT.Numerico
			pFields(52).HasDomain = False
			pFields(52).Obrigatorio = False
			pFields(52).Disabled = False
			pFields(52).ErrType = ERR_TYPE.Rejeicao

		Catch oExcept As Exception
			' Err.Number, Err.Source and Erl are read inside the Catch so the log gets the values
			' of this failure. The exception is then rethrown as an ApplicationException that
			' carries the original message.
			Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, oExcept.Message, Err.Source, Erl)
			Throw New ApplicationException(oExcept.Message, oExcept.InnerException)
		End Try

	End Sub

	''' <summary>
	''' Fills mDomain with pairs of a pFields field number and one allowed value, using uppercase
	''' letters or digits. Several entries share one Key, and their order does not matter because
	''' CheckDomain scans every slot. Every index here is fixed by hand, so a new value needs both a
	''' free slot and a larger bound on mDomain. An index past the bound throws, and the Catch logs
	''' the failure and rethrows it.
	''' </summary>
	Public Sub LoadDomains()

		Try
			'carrega os dominios no array mDomain()
			mDomain(0).Key = 12 'o field_number do campo do tipo 10 = campo=CODIGO_NATUREZA_DO_NEGOCIO
			' Field 12 accepts only "4" or "5".
			mDomain(0).Value = "4"
			mDomain(1).Key = 12
			mDomain(1).Value = "5"
			mDomain(2).Key = 13 'o field_number do campo do tipo 10 = campo=CODIGO_FINALIDADE_DO_ARQUIVO
			' Field 13 accepts "1" to "4", one entry per value.
			mDomain(2).Value = "1"
			mDomain(3).Key = 13
			mDomain(3).Value = "2"
			mDomain(4).Key = 13
			mDomain(4).Value = "3"
			mDomain(5).Key = 13
			mDomain(5).Value = "4"
			mDomain(6).Key = 27 'o field_number do campo no tipo 65 = campo=CODIGO_NATUREZA_DO_NEGOCIO
			' Field 27 accepts "1" or "2"; field 28 starts with the same two values and gets more
			' at the end of this routine.
			mDomain(6).Value = "1"
			mDomain(7).Key = 27
			mDomain(7).Value = "2"
			mDomain(8).Key = 28 'o field_number do campo no tipo 65 = campo=TIPO_DA_OPERACAO
			mDomain(8).Value = "1"
			mDomain(9).Key = 28
			mDomain(9).Value = "2"
			mDomain(10).Key = 30 'o field_number do campo no tipo 65 = campo=MODELO_DE_DOCUMENTO_FISCAL
			mDomain(10).Value = "14"     '14=Nota Fiscal/Conta de Fornecimento de Energia Elétrica
			mDomain(11).Key = 30
			mDomain(11).Value = "15"     '15=Nota Fiscal de Serviço de Comunicação
			mDomain(12).Key = 30
			mDomain(12).Value = "16"     '16=Nota Fiscal de Serviço de Telecomunicação
			mDomain(13).Key = 30
			mDomain(13).Value = "13"     'Mundança 19/06/2009 da versão V0700 para a v0900 - Impresso FS-Z (Norma PN201)
			mDomain(14).Key = 30
			mDomain(14).Value = "01"     'Mundança 22/06/2009 da versão V0800 para a v0900 - Nota Fiscal 1/1A Modelo 01
			mDomain(15).Key = 30
			mDomain(15).Value = "21"     'Mundança 22/06/2009 da versão V0800 para a v0900 - Nota Fiscal de Serviço de Comunicação-NFSC Modelo 21
			mDomain(16).Key = 30
			mDomain(16).Value = "07"     'Mundança 22/06/2009 da versão V0900 para a v0904 - Nota Fiscal de Serviço de Transporte-NFST Modelo 07
			mDomain(17).Key = 30
			mDomain(17).Value = "02"     'Mundança 04/07/2012 da versão V1400 para a v1500 - Nota fiscal 2/2A - Modelo 02
			mDomain(18).Key = 30
			mDomain(18).Value = "52"     'Mundança 21/08/2013 da versão V1494 para a v1495 - Documento de Frente de Caixa Modelo 52.
			mDomain(19).Key = 30
			mDomain(19).Value = "00"     'Mudnaca 06/07/2016 - versao 1400 - COTEPE 57/2015 - valor default para campo se for branco
			'dominios da UF
			mDomain(20).Key = 7
			' Key 7 is record 10's UF field. Its list continues with "ES" and "AC" further down,
			' outside this group.
			mDomain(20).Value = "RS"
			mDomain(21).Key = 7
			mDomain(21).Value = "AL"
			mDomain(22).Key = 7
			mDomain(22).Value = "AM"
			mDomain(23).Key = 7
			mDomain(23).Value = "AP"
			mDomain(24).Key = 7
			mDomain(24).Value = "BA"
			mDomain(25).Key = 7
			mDomain(25).Value = "CE"
			mDomain(26).Key = 7
			mDomain(26).Value = "DF"
			mDomain(27).Key = 7
			mDomain(27).Value = "GO"
			mDomain(28).Key = 7
			mDomain(28).Value = "MA"
			mDomain(29).Key = 7
			mDomain(29).Value = "MG"
			mDomain(30).Key = 7
			mDomain(30).Value = "MS"
			mDomain(31).Key = 7
			mDomain(31).Value = "MT"
			mDomain(32).Key = 7
			mDomain(32).Value = "PA"
			mDomain(33).Key = 7
			mDomain(33).Value = "PB"
			mDomain(34).Key = 7
			mDomain(34).Value = "PE"
			mDomain(35).Key = 7
			mDomain(35).Value = "PI"
			mDomain(36).Key = 7
			mDomain(36).Value = "PR"
			mDomain(37).Key = 7
			mDomain(37).Value = "RJ"
			mDomain(38).Key = 7
			mDomain(38).Value = "RN"
			mDomain(39).Key = 7
			mDomain(39).Value = "RO"
			mDomain(40).Key = 7
			mDomain(40).Value = "RR"
			mDomain(41).Key = 7
			mDomain(41).Value = "SC"
			mDomain(42).Key = 7
			mDomain(42).Value = "SE"
			mDomain(43).Key = 7
			mDomain(43).Value = "SP"
			mDomain(44).Key = 7
			mDomain(44).Value = "TO"
			'Mudança 12/08/13 - versão 1493 - inclusao da UF=ES na version=1494 - NTE 06/2013 12/08/13
			mDomain(45).Key = 7
			mDomain(45).Value = "ES"
			'dominios da UF zD5 (contribuinte cadastrado em uma das UFs) 
			mDomain(46).Key = 35
			' Key 35 is record 65's UF field and gets the same set of codes as Key 7, listed in a
			' different order.
			mDomain(46).Value = "RR"
			mDomain(47).Key = 35
			mDomain(47).Value = "SC"
			mDomain(48).Key = 35
			mDomain(48).Value = "SE"
			mDomain(49).Key = 35
			mDomain(49).Value = "SP"
			mDomain(50).Key = 35
			mDomain(50).Value = "RS"
			mDomain(51).Key = 35
			mDomain(51).Value = "AL"
			mDomain(52).Key = 35
			mDomain(52).Value = "AM"
			mDomain(53).Key = 35
			mDomain(53).Value = "AP"
			mDomain(54).Key = 35
			mDomain(54).Value = "BA"
			mDomain(55).Key = 35
			mDomain(55).Value = "CE"
			mDomain(56).Key = 35
			mDomain(56).Value = "DF"
			mDomain(57).Key = 35
			mDomain(57).Value = "GO"
			mDomain(58).Key = 35
			mDomain(58).Value = "MA"
			mDomain(59).Key = 35
			mDomain(59).Value = "MG"
			mDomain(60).Key = 35
			mDomain(60).Value = "MS"
			mDomain(61).Key = 35
			mDomain(61).Value = "MT"
			mDomain(62).Key = 35
			mDomain(62).Value = "PA"
			mDomain(63).Key = 35
			mDomain(63).Value = "PB"
			mDomain(64).Key = 35
			mDomain(64).Value = "PE"
			mDomain(65).Key = 35
			mDomain(65).Value = "PI"
			mDomain(66).Key = 35
			mDomain(66).Value = "PR"
			mDomain(67).Key = 35
			mDomain(67).Value = "RJ"
			mDomain(68).Key = 35
			mDomain(68).Value = "RN"
			mDomain(69).Key = 35
			mDomain(69).Value = "RO"
			mDomain(70).Key = 35
			mDomain(70).Value = "TO"
			'Mudança 12/08/13 - versão 1493 - inclusao da UF=ES na version=1494 - NTE 06/2013 12/08/13
			mDomain(71).Key = 35
			mDomain(71).Value = "ES"
			'Mudança 03/05/18 - versão 2004 - inclusao da UF=AC na version=2004 - NTE 08/2018 22/08/18
			mDomain(72).Key = 7
			' These entries sit after the other UF groups, but CheckDomain still finds them
			' because it scans every slot.
			mDomain(72).Value = "AC"
			mDomain(73).Key = 35
			mDomain(73).Value = "AC"
			'Mudanco de versao 1494 para a 1495 - cotepe 41/2013 - 17/02/2014
			mDomain(74).Key = 28
			' With these entries, field 28 accepts "1" to "5".
			mDomain(74).Value = "3"
			mDomain(75).Key = 28
			mDomain(75).Value = "4"
			mDomain(76).Key = 28
			mDomain(76).Value = "5"

		Catch oExcept As Exception
			Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, oExcept.Message, Err.Source, Erl)
			Throw New ApplicationException(oExcept.Message, oExcept.InnerException)
		End Try

	End Sub

	''' <summary>
	''' Answers whether Value is an allowed content for the field numbered Index by scanning all of
	''' mDomain and stopping at the first entry whose Key and Value both match. Only the input is
	''' passed through UCase, so stored values must already be uppercase. For example, Index 7 with
	''' "sp" becomes "SP" and matches mDomain(43). No trimming is done, so "4 " does not equal "4".
	''' LoadDomains must run first; before it no entry has a nonzero Key, so any Index from 1 up
	''' returns False.
	''' </summary>
	Public Function CheckDomain(ByRef Index As Byte, ByRef Value As String) As Boolean

		Dim z As Short
		Dim sDetail As String

		Try
			' Starting at False makes a field number with no entries, or a value that is not
			' listed, return False.
			CheckDomain = False
			' This is a linear scan of 77 slots per call. Index 28 with "3" stops at slot 74.
			For z = 0 To UBound(mDomain)
				If mDomain(z).Key = Index Then
					If mDomain(z).Value = UCase(Value) Then
						CheckDomain = True
						Exit For
					End If
				End If
			Next

		Catch oExcept As Exception
			' The inputs are added to the log detail so a failing call can be reproduced.
			sDetail = "Index=" & Index & vbNewLine & "Value=" & Value
			Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", sDetail, Err.Number, oExcept.Message, Err.Source, Erl)
			Throw New ApplicationException(oExcept.Message, oExcept.InnerException)
		End Try

	End Function

#Region "Tabela de Erros"

	''' <summary>
	''' Builds the message table whose indexes serve as error codes. Calling it again throws away
	''' every message added by AddErrTable, so codes issued earlier would then point to nothing or
	''' to different text.
	''' </summary>
	Public Sub LoadErrTable()

		Try
			' ReDim without Preserve gives a fresh array with slots 0 to 63, so only the
			' assignments below hold text.
			ReDim oErrTable(63)

			oErrTable(0) = "Operação interrompida"
			oErrTable(1) = "Registro com tamanho inválido"
			oErrTable(2) = "O Registro 10 deve ser único"
			oErrTable(3) = "Dia de início de período deve ser igual a 1"
			oErrTable(4) = "Posterior a data atual"
			oErrTable(5) = "Dia final do período deve ser igual ao último dia do mês"
			oErrTable(6) = "Anterior à data inicial do período"
			oErrTable(7) = "Dígito verificador inválido. A UF pode não ser compatível com a IE."
			oErrTable(8) = "O Registro 11 deve ser único"
			oErrTable(9) = "Conteúdo deve ser informado quando Complemento igual a branco"
			oErrTable(10) = "Registro 65 fora de ordem. CNPJ/CPF ou IE diferente do registro 65 anterior"
			oErrTable(11) = "Registro 65 fora de ordem. Data da Operação e Numero da Autorização menor que o do registro 65 anterior"
			oErrTable(12) = "Registro 65 fora de ordem. CNPJ/CPF menor ou igual ao registro 66 anterior"
			oErrTable(13) = "Registro 65 fora de ordem"
			oErrTable(14) = "Conteúdo igual ao CNPJ informado no registro tipo 10"
			oErrTable(15) = "Conteúdo igual ao IE informado no registro tipo 10"
			oErrTable(16) = "Não esta contida no período informado no registro tipo 10"
			oErrTable(17) = "Conteúdo não informado para campo de informação compulsória"
			oErrTable(18) = "Registros tipo 65 não encontrados para o período de referência informado"
			oErrTable(19) = "Registro 66 fora de ordem. CNPJ/CPF diferente do registro 65 anterior"
			oErrTable(20) = "Conteúdo inválido (MMYYYY)"
			oErrTable(21) = "Não está contido no período informado no registro tipo 10"
			oErrTable(22) = "Valor não confere com soma dos registros do tipo 65"
			oErrTable(23) = "Registros tipo 65 não encontrados para o período de referência informado"
			oErrTable(24) = "Registro 66 fora de ordem. CNPJ/CPF menor que registro 66 anterior"
			oErrTable(25) = "Conteúdo duplicado para mesmo CNPJ"
			oErrTable(26) = "Registro 66 fora de ordem"
			oErrTable(27) = "O Registro 90 deve ser único"
			oErrTable(28) = "O Registro 90 deve ser o último registro do arquivo"
			oErrTable(29) = "Conteúdo difere do CNPJ informado no registro tipo 10"
			oErrTable(30) = "Conteúdo difere da IE informada no registro tipo 10"
			oErrTable(31) = "Não corresponde à quantidade de registros tipo 65 lidos"
			oErrTable(32) = "Não corresponde à quantidade de registros tipo 66 lidos"
			oErrTable(33) = "Não corresponde à quantidade de registros encontrados no arquivo"
			oErrTable(34) = "Tipo de registro desconhecido"
			oErrTable(35) = "Registro do tipo 90 não encontrado"
			oErrTable(36) = "Conteúdo fixo diferente do esperado"
			oErrTable(37) = "Conteúdo não é compatível com formato do campo"
			oErrTable(38) = "Conteúdo fora do domínio"
			oErrTable(39) = "Conteúdo inválido (AAAAMMDD)"
			oErrTable(40) = "Dígito verificador inválido"
			oErrTable(41) = "Registro tipo 66 não encontrado para o período informado"
			oErrTable(42) = "Registro com conteúdo duplicado"
			oErrTable(43) = "Campos alfanuméricos, quando preenchidos, devem ser alinhados a esquerda"
			' The text starts with a space on purpose, so it can follow other text.
			oErrTable(44) = " 4 é valido somente para o estado da Bahia"
			oErrTable(45) = "Arquivo deve conter dados de uma unica UF."
			oErrTable(46) = "Registro 66 fora de ordem. Periodo referência menor que registro 66 anterior"
			oErrTable(47) = "Campo deve ser preenchido com brancos"
			oErrTable(48) = "Só permite 1 ou 2 para UF=RN!"
			oErrTable(49) = "Qdo inf. deve ter 7 posições preenchidas."
			'Novos erros da versão 0700 para a versao 1000
			oErrTable(50) = "A primeira linha do arquivo deve conter um registro tipo 10"
			oErrTable(51) = "Registro com tamanho inválido. O Registro tipo 10 deve conter 126 bytes"
			oErrTable(52) = "A segunda linha do arquivo deve conter um registro tipo 11"
			oErrTable(53) = "Registro com tamanho inválido. O Registro tipo 11 deve conter 126 bytes"
			oErrTable(54) = "Registro Tipo 10 e/ou Tipo 11 com problema"
			oErrTable(55) = "Primeiro registro tipo 65 com UF inválida"
			oErrTable(56) = "UF=RN aceita apenas finalidade 1 e 2"
			oErrTable(57) = "Finalidade 4 é válida apenas para a Bahia"
			oErrTable(58) = "O terceiro registro do arquivo deve ser TR65 ou TR90"
			oErrTable(60) = "Código Municipio IBGE inválido."
			'Mudança versão 1100 - 28/09/2015 - Cotepe 12-2014 - Novas validações
			oErrTable(61) = "Código inválido. "
			oErrTable(62) = "Campo numérico deve ser preenchido alinhado a direita e com zeros a esquerda."
			oErrTable(63) = "Registro diferente de 10, 11, 65, 66 ou 90."
			'Próximo erro = oErrTable(64)
			'Se alterar a quantidade de erros de 64 para outra é necessário alterar o "ReDim oErrTable(63)" acima

		Catch oExcept As Exception
			Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", Err.Number, oExcept.Message, Err.Source, Erl)
			Throw New ApplicationException(oExcept.Message, oExcept.InnerException)
		End Try

	End Sub

#End Region

	''' <summary>
	''' Appends sValue at the next free index of oErrTable and returns that index as its code. Right
	''' after LoadErrTable the upper bound is 63, so the first call stores at 64 and returns 64, and
	''' the next returns 65. oErrTable must already be dimensioned, or UBound throws, and that
	''' failure is logged with sValue and rethrown.
	''' </summary>
	Public Function AddErrTable(ByVal sValue As String) As Short

		Dim iCode As Short

		Try
			' UBound returns an Integer, but the largest value reached is 32767, which still fits
			' in the Short iCode.
			iCode = UBound(oErrTable) + 1
			' When the new slot would be 32766, a fixed notice about too many errors is stored
			' there instead of sValue. The upper bound then stays at 32766 for good.
			If iCode = 32766 Then
				ReDim Preserve oErrTable(iCode)
				oErrTable(iCode) = "Foram encontrados mais de 32.766 erros no arquivo! Verifique os erros reportados e valide o arquivo novamente para ver os demais erros."
			ElseIf iCode > 32766 Then
				' After the cap, iCode is 32767. Nothing is stored, and the call returns 32766,
				' the index of the notice, so every later error points to that one message.
				iCode = 32766
			Else
				ReDim Preserve oErrTable(iCode)
				oErrTable(iCode) = sValue
			End If

			' The returned code is the array index holding the message text, except after the cap,
			' where it always points to the notice.
			Return iCode

		Catch oExcept As Exception
			Call RegistraErro(My.Application.Info.Title, sNomeClasse, System.Reflection.MethodBase.GetCurrentMethod.Name, "", "sValue=" & sValue, Err.Number, oExcept.Message, Err.Source, Erl)
			Throw New ApplicationException(oExcept.Message, oExcept.InnerException)
		End Try

	End Function


End Module
