' Holds one company record and normalizes text as it is assigned. Every string setter trims and
' upper-cases its input, and most then cut it to a fixed width with Mid. CveCia and NomCia are
' required and throw a plain Exception on input they refuse. The other string setters ignore
' Nothing or empty input and keep their current value. The constructor writes the backing fields
' directly, so a new instance starts with empty strings, TypTab 'F' and OriEmp 1, even though the
' two required setters would refuse empty values; setters do not depend on each other, so
' properties can be assigned in any order.
Namespace CRM.EntityObjects
Public Class CLS_HotelCompanyInfo

    ''' <summary>
    ''' Sets defaults without going through the setters, so a caller that never assigns CveCia or
    ''' NomCia gets empty required fields and no exception.
    ''' </summary>
    Public Sub New()
        _CveCia = String.Empty
        _NomCia = String.Empty
        _TypTab = "F"
        _Direcc = String.Empty
        _Coloni = String.Empty
        _Ciudad = String.Empty
        _Estado = String.Empty
        _Pais = String.Empty
        _CodPos = String.Empty
        _Telefo = String.Empty
        _Fax = String.Empty
        _Email = String.Empty
        _RFC = String.Empty
        _RazonS = String.Empty
        _Conta1 = String.Empty
        _Conta2 = String.Empty
        _Conta3 = String.Empty
        _PuesC1 = String.Empty
        _PuesC2 = String.Empty
        _PuesC3 = String.Empty
        _Email1 = String.Empty
        _Email2 = String.Empty
        _Email3 = String.Empty
        _TelC1 = String.Empty
        _TelC2 = String.Empty
        _TelC3 = String.Empty
        _ExtC1 = String.Empty
        _ExtC2 = String.Empty
        _ExtC3 = String.Empty
        _CvSeme = String.Empty
        _OriEmp = 1
        _Otro19 = String.Empty
        _Otro20 = String.Empty
    End Sub

    ''' <summary>
    ''' Written only by the constructor and the setter below, so after a successful set it always
    ''' holds 1 to 4 upper-case characters with no surrounding spaces.
    ''' </summary>
    Private _CveCia As String
    Public Property CveCia As String
        Get
            Return _CveCia
        End Get
        Set(value As String)
            ' The length is tested before trimming, so the limit counts surrounding spaces: " AB
            ' " is 5 long and throws. Nothing, empty, whitespace-only or 5+
            ' characters raise a plain Exception and are never cut short.
            If (Not String.IsNullOrWhiteSpace(value) AndAlso (value.Length > 0 AndAlso value.Length < 5)) Then
                ' Example: " ab" has length 3, passes the check and is stored as "AB".
                _CveCia = value.Trim.ToUpper
            Else Throw New Exception("Debe asignar la cve de la compañía.")
            End If
        End Set
    End Property

    Private _NomCia As String
    Public Property NomCia As String
        Get
            Return _NomCia
        End Get
        Set(value As String)
            ' Unlike CveCia, this uses IsNullOrEmpty and measures the untrimmed value, so up to
            ' 100 raw characters pass, and a value made only of spaces is accepted and stored as
            ' an empty string after Trim.
            If (Not String.IsNullOrEmpty(value) AndAlso (value.Length > 0 AndAlso value.Length <= 100)) Then
                ' No Mid is needed here because the length check above already keeps the trimmed
                ' result at 100 characters or fewer.
                _NomCia = value.Trim.ToUpper
            Else Throw New Exception("Debe asignar el nombre de la compañía")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Char without checks.
    ''' </summary>
    Private _TypTab As Char
    Public Property TypTab As Char
        Get
            Return _TypTab
        End Get
        Set(value As Char)
            _TypTab = value
        End Set
    End Property

    Private _Direcc As String
    Public Property Direcc As String
        Get
            Return _Direcc
        End Get
        Set(value As String)
            ' Nothing or empty input is ignored and the previous value kept, so this setter cannot
            ' clear the field; a string of spaces does reach the next line and becomes empty after
            ' Trim.
            If (Not String.IsNullOrEmpty(value)) Then
                ' Trims, upper-cases, then keeps the first 100 characters; Mid is 1-based and
                ' returns the whole string when it is shorter, so "  av. reforma 12 " becomes "AV.
                ' REFORMA 12".
                _Direcc = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _Coloni As String
    Public Property Coloni As String
        Get
            Return _Coloni
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                ' Same rule as Direcc with a 50-character limit, shared by Coloni, Ciudad, Estado
                ' and Pais.
                _Coloni = Mid(value.Trim.ToUpper, 1, 50)
            End If
        End Set
    End Property

    Private _Ciudad As String
    Public Property Ciudad As String
        Get
            Return _Ciudad
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _Ciudad = Mid(value.Trim.ToUpper, 1, 50)
            End If
        End Set
    End Property

    Private _Estado As String
    Public Property Estado As String
        Get
            Return _Estado
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _Estado = Mid(value.Trim.ToUpper, 1, 50)
            End If
        End Set
    End Property

    Private _Pais As String
    Public Property Pais As String
        Get
            Return _Pais
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _Pais = Mid(value.Trim.ToUpper, 1, 50)
            End If
        End Set
    End Property

    Private _CodPos As String
    Public Property CodPos As String
        Get
            Return _CodPos
        End Get
        Set(value As String)
            ' Cut to 10 characters after trimming, so "  12345-6789 ABC" keeps "12345-6789".
            If (Not String.IsNullOrEmpty(value)) Then _CodPos = Mid(value.Trim.ToUpper, 1, 10)
        End Set
    End Property

    Private _Telefo As String
    Public Property Telefo As String
        Get
            Return _Telefo
        End Get
        Set(value As String)
            ' Telefo, Fax, TelC1 to TelC3, ExtC1 to ExtC3 and FolCed all keep at most 20
            ' characters; upper-casing leaves digits and symbols unchanged.
            If (Not String.IsNullOrEmpty(value)) Then _Telefo = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _Fax As String
    Public Property Fax As String
        Get
            Return _Fax
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _Fax = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _Email As String
    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                ' Stored upper-cased like every other text field, so a lower-case address read
                ' back will not match its original spelling exactly.
                _Email = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _RFC As String
    Public Property RFC As String
        Get
            Return _RFC
        End Get
        Set(value As String)
            ' Limited to 20 characters with no format check; any non-empty text is accepted.
            If (Not String.IsNullOrEmpty(value)) Then _RFC = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _RazonS As String
    Public Property RazonS As String
        Get
            Return _RazonS
        End Get
        Set(value As String)
            ' The widest field, cut at 200 characters.
            If (Not String.IsNullOrEmpty(value)) Then _RazonS = Mid(value.Trim.ToUpper, 1, 200)
        End Set
    End Property

    Private _Conta1 As String
    Public Property Conta1 As String
        Get
            Return _Conta1
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                ' The Conta, PuesC and Email fields of the three contact slots all use the
                ' 100-character limit; the slots are independent and none is required.
                _Conta1 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _Conta2 As String
    Public Property Conta2 As String
        Get
            Return _Conta2
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _Conta2 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _Conta3 As String
    Public Property Conta3 As String
        Get
            Return _Conta3
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _Conta3 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _PuesC1 As String
    Public Property PuesC1 As String
        Get
            Return _PuesC1
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _PuesC1 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _PuesC2 As String
    Public Property PuesC2 As String
        Get
            Return _PuesC2
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _PuesC2 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _PuesC3 As String
    Public Property PuesC3 As String
        Get
            Return _PuesC3
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _PuesC3 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _Email1 As String
    Public Property Email1 As String

        Get
            Return _Email1
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                ' Only the trimmed, upper-cased text is kept; no address format is checked.
                _Email1 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _Email2 As String
    Public Property Email2 As String
        Get
            Return _Email2
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _Email2 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _Email3 As String
    Public Property Email3 As String
        Get
            Return _Email3
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                _Email3 = Mid(value.Trim.ToUpper, 1, 100)
            End If
        End Set
    End Property

    Private _TelC1 As String
    Public Property TelC1 As String

        Get
            Return _TelC1
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _TelC1 = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _TelC2 As String
    Public Property TelC2 As String

        Get
            Return _TelC2
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _TelC2 = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _TelC3 As String
    Public Property TelC3 As String

        Get
            Return _TelC3
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _TelC3 = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _ExtC1 As String
    Public Property ExtC1 As String
        Get
            Return _ExtC1
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _ExtC1 = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _ExtC2 As String
    Public Property ExtC2 As String
        Get
            Return _ExtC2
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _ExtC2 = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _ExtC3 As String
    Public Property ExtC3 As String
        Get
            Return _ExtC3
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _ExtC3 = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _CvSeme As String
    Public Property CvSeme As String
        Get
            Return _CvSeme
        End Get
        Set(value As String)
            ' Keeps 4 characters, so "abcdef" becomes "ABCD".
            If (Not String.IsNullOrEmpty(value)) Then _CvSeme = Mid(value.Trim.ToUpper, 1, 4)
        End Set
    End Property

    Private _FolCed As String
    Public Property FolCed As String
        Get
            Return _FolCed
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _FolCed = Mid(value.Trim.ToUpper, 1, 20)
        End Set
    End Property

    Private _OriEmp As Integer
    Public Property OriEmp As Integer
        Get
            Return _OriEmp
        End Get
        Set(value As Integer)
            ' Stored as given, with no range check.
            _OriEmp = value
        End Set
    End Property

    Private _Otro19 As String
    Public Property Otro19 As String
        Get
            Return _Otro19
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then
                ' Otro19 and Otro20 use the same 4-character cut as CvSeme.
                _Otro19 = Mid(value.Trim.ToUpper, 1, 4)
            End If
        End Set
    End Property


    Private _Otro20 As String
    Public Property Otro20 As String
        Get
            Return _Otro20
        End Get
        Set(value As String)
            If (Not String.IsNullOrEmpty(value)) Then _Otro20 = Mid(value.Trim.ToUpper, 1, 4)
        End Set
    End Property

End Class
End Namespace
