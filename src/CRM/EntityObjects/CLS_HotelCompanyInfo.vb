Namespace CRM.EntityObjects
	''' <summary>
	''' Holds one company record whose text setters trim and upper-case their input. Most then cap
	''' the length with Mid, while CveCia and NomCia instead throw on bad input, so every getter
	''' returns text already normalised.
	''' </summary>
	Public Class CLS_HotelCompanyInfo
		''' <summary>
		''' Text fields start as String.Empty, so a getter returns an empty string, not Nothing,
		''' when its setter was never called or was only given null or empty input.
		''' </summary>
		Dim _CveCia As String = String.Empty
		Dim _NomCia As String = String.Empty
		''' <summary>
		''' TypTab starts as "F" and OriEmp as 1 until a caller assigns something else.
		''' </summary>
		Dim _TypTab As Char = "F"
		Dim _Direcc As String = String.Empty
		Dim _Coloni As String = String.Empty
		Dim _Ciudad As String = String.Empty
		Dim _Estado As String = String.Empty
		Dim _Pais As String = String.Empty
		Dim _Codpos As String = String.Empty
		Dim _Telefo As String = String.Empty
		Dim _Fax As String = String.Empty
		Dim _Email As String = String.Empty
		Dim _Rfc As String = String.Empty
		Dim _RazonS As String = String.Empty
		Dim _Conta1 As String = String.Empty
		Dim _Conta2 As String = String.Empty
		Dim _Conta3 As String = String.Empty
		Dim _PuesC1 As String = String.Empty
		Dim _PuesC2 As String = String.Empty
		Dim _PuesC3 As String = String.Empty
		Dim _Email1 As String = String.Empty
		Dim _Email2 As String = String.Empty
		Dim _Email3 As String = String.Empty
		Dim _TelC1 As String = String.Empty
		Dim _TelC2 As String = String.Empty
		Dim _TelC3 As String = String.Empty
		Dim _ExtC1 As String = String.Empty
		Dim _ExtC2 As String = String.Empty
		Dim _ExtC3 As String = String.Empty
		Dim _CvSeme As String = String.Empty
		''' <summary>
		''' Unlike the other text fields, _FolCed has no initializer, so FolCed returns Nothing
		''' until a non-empty value is set.
		''' </summary>
		Dim _FolCed As String
		Dim _OriEmp As Integer = 1
		Dim _Otro19 As String = String.Empty
		Dim _Otro20 As String = String.Empty

		Public Property CveCia As String
			Get
				Return _CveCia
			End Get
			Set(ByVal value As String)
				' The length test runs on the untrimmed value. So " ABCD" (5 characters) is
				' rejected even though it trims to 4, while "  " passes and is stored as an empty
				' string.
				If Not String.IsNullOrEmpty(value) AndAlso value.Length > 0 AndAlso value.Length < 5 Then
					_CveCia = value.Trim.ToUpper
				Else
					' Null, empty or too-long input throws and leaves the previous code in place,
					' so callers assigning unchecked input must be ready to catch it.
					Throw New Exception("El código de la empresa debe ser un campo de tipo caracter con longitud máxima de 4.")
				End If
			End Set
		End Property
		Public Property NomCia As String
			Get
				Return _NomCia
			End Get
			Set(ByVal value As String)
				' Same pattern as CveCia with a 100-character limit on the raw value: a
				' 101-character name throws even if trimming trailing spaces would bring it to 95.
				If Not String.IsNullOrEmpty(value) AndAlso value.Length > 0 AndAlso value.Length <= 100 Then
					_NomCia = value.Trim.ToUpper
				Else
					Throw New Exception("El nombre de la empresa debe ser un campo de tipo caracter con longitud máxima de 100.")
				End If
			End Set
		End Property
		''' <summary>
		''' Stored exactly as given, with no validation.
		''' </summary>
		Public Property TypTab As Char
			Get
				Return _TypTab
			End Get
			Set(ByVal value As Char)
				_TypTab = value
			End Set
		End Property
		Public Property Direcc As String
			Get
				Return _Direcc
			End Get
			Set(ByVal value As String)
				' Null or empty input is ignored, so assigning "" cannot clear an address already
				' set; only a whitespace-only string, which trims to "", does.
				If Not String.IsNullOrEmpty(value) Then
					' Trim runs before Mid, so the 100-character cap counts only trimmed text. A
					' 120-character address with 5 leading spaces keeps characters 6 through 105
					' of the original. Mid returns the whole string when it is shorter than the
					' cap.
					_Direcc = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property Coloni As String
			Get
				Return _Coloni
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' Coloni, Ciudad, Estado and Pais all follow the same rule: ignore empty
					' input, trim, upper-case and keep at most 50 characters.
					_Coloni = Mid(value.Trim.ToUpper, 1, 50)
				End If
			End Set
		End Property
		Public Property Ciudad As String
			Get
				Return _Ciudad
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Ciudad = Mid(value.Trim.ToUpper, 1, 50)
				End If
			End Set
		End Property
		Public Property Estado As String
			Get
				Return _Estado
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Estado = Mid(value.Trim.ToUpper, 1, 50)
				End If
			End Set
		End Property
		Public Property Pais As String
			Get
				Return _Pais
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Pais = Mid(value.Trim.ToUpper, 1, 50)
				End If
			End Set
		End Property
		Public Property CodPos As String
			Get
				Return _Codpos
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' CodPos keeps at most 10 characters, and any letters in it are stored upper
					' case.
					_Codpos = Mid(value.Trim.ToUpper, 1, 10)
				End If
			End Set
		End Property
		Public Property Telefo As String
			Get
				Return _Telefo
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' Telefo, Fax, RFC and the TelC and ExtC fields share this 20-character cap.
					_Telefo = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property Fax As String
			Get
				Return _Fax
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Fax = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property Email As String
			Get
				Return _Email
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' Email is upper-cased like every other text field, so comparisons against the
					' stored value must use upper case or ignore case.
					_Email = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property RFC As String
			Get
				Return _Rfc
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Rfc = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property RazonS As String
			Get
				Return _RazonS
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' RazonS has the largest cap in the class, 200 characters.
					_RazonS = Mid(value.Trim.ToUpper, 1, 200)
				End If
			End Set
		End Property
		Public Property Conta1 As String
			Get
				Return _Conta1
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' The numbered groups Conta1-3, PuesC1-3 and Email1-3 are independent fields.
					' Each keeps at most 100 characters, and setting one leaves the others
					' unchanged.
					_Conta1 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property Conta2 As String
			Get
				Return _Conta2
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Conta2 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property Conta3 As String
			Get
				Return _Conta3
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Conta3 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property PuesC1 As String
			Get
				Return _PuesC1
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_PuesC1 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property PuesC2 As String
			Get
				Return _PuesC2
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_PuesC2 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property PuesC3 As String
			Get
				Return _PuesC3
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_PuesC3 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property Email1 As String
			Get
				Return _Email1
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Email1 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property Email2 As String
			Get
				Return _Email2
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Email2 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property Email3 As String
			Get
				Return _Email3
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Email3 = Mid(value.Trim.ToUpper, 1, 100)
				End If
			End Set
		End Property
		Public Property TelC1 As String
			Get
				Return _TelC1
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_TelC1 = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property TelC2 As String
			Get
				Return _TelC2
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_TelC2 = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property TelC3 As String
			Get
				Return _TelC3
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_TelC3 = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property ExtC1 As String
			Get
				Return _ExtC1
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_ExtC1 = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property ExtC2 As String
			Get
				Return _ExtC2
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_ExtC2 = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property ExtC3 As String
			Get
				Return _ExtC3
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_ExtC3 = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		''' <summary>
		''' CvSeme keeps at most 4 characters.
		''' </summary>
		Public Property CvSeme As String
			Get
				Return _CvSeme
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' An input such as "  abcdef" becomes "ABCD": trimming gives "abcdef",
					' upper-casing gives "ABCDEF", and Mid keeps the first 4 characters.
					_CvSeme = Mid(value.Trim.ToUpper, 1, 4)
				End If
			End Set
		End Property
		Public Property FolCed As String
			Get
				Return _FolCed
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' Because empty input is ignored, FolCed cannot be set back to Nothing through
					' this setter once it holds a value.
					_FolCed = Mid(value.Trim.ToUpper, 1, 20)
				End If
			End Set
		End Property
		Public Property OriEmp As Integer
			Get
				Return _OriEmp
			End Get
			Set(ByVal value As Integer)
				' Any Integer is accepted, including zero and negative values.
				_OriEmp = value
			End Set
		End Property
		Public Property Otro19 As String
			Get
				Return _Otro19
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					' Otro19 and Otro20 use the same 4-character cap as CvSeme.
					_Otro19 = Mid(value.Trim.ToUpper, 1, 4)
				End If
			End Set
		End Property
		Public Property Otro20 As String
			Get
				Return _Otro20
			End Get
			Set(ByVal value As String)
				If Not String.IsNullOrEmpty(value) Then
					_Otro20 = Mid(value.Trim.ToUpper, 1, 4)
				End If
			End Set
		End Property

	End Class

	''' <summary>
	''' Plain auto-properties with no defaults or validation: Id, CompanyId and HotelId start at 0
	''' and CompanyCode at Nothing. CompanyCode is not trimmed or upper-cased here, so nothing
	''' forces it into the form CveCia stores.
	''' </summary>
	Public Class CLS_HotelCompanyRelationInfo
		Public Property Id As Long
		Public Property CompanyId As Long
		Public Property HotelId As Integer
		Public Property CompanyCode As String
	End Class

	''' <summary>
	''' Unlike CLS_HotelCompanyInfo, these setters store values unchanged, with no trimming,
	''' upper-casing, length cap or null check. Assigning Nothing therefore makes the getter return
	''' Nothing despite the String.Empty initializers.
	''' </summary>
	Public Class CLS_HotelInfo
		Public Property Id As Long
		Dim _Code As String = String.Empty
		Dim _Name As String = String.Empty
		Dim _Description As String = String.Empty
		Dim _Server As String = String.Empty
		''' <summary>
		''' Port starts at 0 and StatType at "F" until assigned.
		''' </summary>
		Dim _Port As Integer
		Dim _StatType As Char = "F"
		Dim _ConnectionStatus As String = String.Empty
		Dim _EmailHotelAdministrator As String = String.Empty

		Public Property Code As String
			Get
				Return _Code
			End Get
			Set(ByVal value As String)
				' Any string, including Nothing or one with surrounding spaces, is kept as given.
				_Code = value
			End Set
		End Property

		Public Property Name As String
			Get
				Return _Name
			End Get
			Set(ByVal value As String)
				_Name = value
			End Set
		End Property

		Public Property Description As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property

		Public Property Server As String
			Get
				Return _Server
			End Get
			Set(ByVal value As String)
				_Server = value
			End Set
		End Property

		Public Property Port As Integer
			Get
				Return _Port
			End Get
			Set(ByVal value As Integer)
				_Port = value
			End Set
		End Property

		Public Property StatType As Char
			Get
				Return _StatType
			End Get
			Set(ByVal value As Char)
				_StatType = value
			End Set
		End Property

		Public Property ConnectionStatus As String
			Get
				Return _ConnectionStatus
			End Get
			Set(ByVal value As String)
				_ConnectionStatus = value
			End Set
		End Property

		Public Property EmailHotelAdministrator As String
			Get
				Return _EmailHotelAdministrator
			End Get
			Set(ByVal value As String)
				_EmailHotelAdministrator = value
			End Set
		End Property

	End Class

	''' <summary>
	''' Same unvalidated pattern as CLS_HotelInfo: Code, Name and Description store whatever they
	''' receive.
	''' </summary>
	Public Class CLS_MarketSegmentInfo
		Public Property Id As Long
		Dim _Code As String = String.Empty
		Dim _Name As String = String.Empty
		Dim _Description As String = String.Empty

		''' <summary>
		''' Field-name constants for this record. Id maps to "num_doc", while Code, Name and
		''' Description equal their own property names.
		''' </summary>
		Public Class FieldName
			Public Const Id As String = "num_doc"
			Public Const Code As String = "Code"
			Public Const Name As String = "Name"
			Public Const Description As String = "Description"
		End Class

		Public Property Code As String
			Get
				Return _Code
			End Get
			Set(ByVal value As String)
				_Code = value
			End Set
		End Property

		Public Property Name As String
			Get
				Return _Name
			End Get
			Set(ByVal value As String)
				_Name = value
			End Set
		End Property

		Public Property Description As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property
	End Class

End NameSpace
