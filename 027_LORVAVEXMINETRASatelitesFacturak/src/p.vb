Namespace Global
    ''' <summary>
    ''' Look-up of the library's hidden texts. The texts are not part of this code: the number asked
    ''' for is returned as text.
    ''' </summary>
    Friend NotInheritable Class p
        Private Sub New()
        End Sub

        Friend Shared Function a(ByVal n As Integer) As String
            Return n.ToString()
        End Function
    End Class

    ''' <summary>
    ''' The hidden texts that the code reads as constants: each gives its own number as text.
    ''' </summary>
    Friend NotInheritable Class Resource
        Friend Const _917039046 As String = "917039046"
        Friend Const _917047189 As String = "917047189"
        Friend Const _917052641 As String = "917052641"
        Friend Const _917075266 As String = "917075266"
        Friend Const _917075274 As String = "917075274"
        Friend Const _917075309 As String = "917075309"
        Friend Const _917075314 As String = "917075314"
    End Class

    ''' <summary>Hidden texts read as members named for their number (M, C and a number).</summary>
    Friend NotInheritable Class g
        Friend Shared ReadOnly Property C2003 As String
            Get
                Return "2003"
            End Get
        End Property
        Friend Shared ReadOnly Property C2018 As String
            Get
                Return "2018"
            End Get
        End Property
        Friend Shared ReadOnly Property C2022 As String
            Get
                Return "2022"
            End Get
        End Property
        Friend Shared ReadOnly Property M195 As String
            Get
                Return "195"
            End Get
        End Property
        Friend Shared ReadOnly Property M208 As String
            Get
                Return "208"
            End Get
        End Property
        Friend Shared ReadOnly Property M209 As String
            Get
                Return "209"
            End Get
        End Property
        Friend Shared ReadOnly Property M2092 As String
            Get
                Return "2092"
            End Get
        End Property
        Friend Shared ReadOnly Property M2154 As String
            Get
                Return "2154"
            End Get
        End Property
        Friend Shared ReadOnly Property M2173 As String
            Get
                Return "2173"
            End Get
        End Property
        Friend Shared ReadOnly Property M2174 As String
            Get
                Return "2174"
            End Get
        End Property
        Friend Shared ReadOnly Property M2175 As String
            Get
                Return "2175"
            End Get
        End Property
        Friend Shared ReadOnly Property M2180 As String
            Get
                Return "2180"
            End Get
        End Property
        Friend Shared ReadOnly Property M2185 As String
            Get
                Return "2185"
            End Get
        End Property
        Friend Shared ReadOnly Property M2224 As String
            Get
                Return "2224"
            End Get
        End Property
        Friend Shared ReadOnly Property M240 As String
            Get
                Return "240"
            End Get
        End Property
        Friend Shared ReadOnly Property M703 As String
            Get
                Return "703"
            End Get
        End Property
        Friend Shared ReadOnly Property M704 As String
            Get
                Return "704"
            End Get
        End Property
        Friend Shared ReadOnly Property M705 As String
            Get
                Return "705"
            End Get
        End Property
        Friend Shared ReadOnly Property M955 As String
            Get
                Return "955"
            End Get
        End Property
    End Class

    ''' <summary>Hidden texts looked up by number through EncryptedStrings.GetString.</summary>
    Friend NotInheritable Class EncryptedStrings
        Friend Shared Function GetString(ByVal n As Integer) As String
            Return n.ToString()
        End Function
    End Class

    ''' <summary>Hidden texts looked up by number through StringTable.GetString.</summary>
    Friend NotInheritable Class StringTable
        Friend Shared Function GetString(ByVal n As Integer) As String
            Return n.ToString()
        End Function
    End Class

    ''' <summary>Two more look-ups of hidden texts by number (Na, ebc).</summary>
    Friend Module HiddenTextLookups
        Friend Function Na(ByVal n As Integer) As String
            Return n.ToString()
        End Function

        Friend Function ebc(ByVal n As Integer) As String
            Return n.ToString()
        End Function
    End Module
End Namespace

Namespace My
    ''' <summary>Hidden texts read as members named for their number (ID and a number).</summary>
    Friend NotInheritable Class PPL
        Friend Shared ReadOnly Property ID917045843 As String
            Get
                Return "917045843"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917046371 As String
            Get
                Return "917046371"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917046399 As String
            Get
                Return "917046399"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917047113 As String
            Get
                Return "917047113"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917050960 As String
            Get
                Return "917050960"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917059122 As String
            Get
                Return "917059122"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917059372 As String
            Get
                Return "917059372"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917059410 As String
            Get
                Return "917059410"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917068861 As String
            Get
                Return "917068861"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917074906 As String
            Get
                Return "917074906"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917075119 As String
            Get
                Return "917075119"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917075893 As String
            Get
                Return "917075893"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917076109 As String
            Get
                Return "917076109"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917076158 As String
            Get
                Return "917076158"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917076214 As String
            Get
                Return "917076214"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917076218 As String
            Get
                Return "917076218"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917077898 As String
            Get
                Return "917077898"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100036 As String
            Get
                Return "917100036"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100070 As String
            Get
                Return "917100070"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100072 As String
            Get
                Return "917100072"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100105 As String
            Get
                Return "917100105"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100178 As String
            Get
                Return "917100178"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100212 As String
            Get
                Return "917100212"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100217 As String
            Get
                Return "917100217"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100242 As String
            Get
                Return "917100242"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100280 As String
            Get
                Return "917100280"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100313 As String
            Get
                Return "917100313"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100383 As String
            Get
                Return "917100383"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100390 As String
            Get
                Return "917100390"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100440 As String
            Get
                Return "917100440"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100551 As String
            Get
                Return "917100551"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100564 As String
            Get
                Return "917100564"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100598 As String
            Get
                Return "917100598"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100614 As String
            Get
                Return "917100614"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100694 As String
            Get
                Return "917100694"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100715 As String
            Get
                Return "917100715"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100735 As String
            Get
                Return "917100735"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100743 As String
            Get
                Return "917100743"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100789 As String
            Get
                Return "917100789"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100803 As String
            Get
                Return "917100803"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100880 As String
            Get
                Return "917100880"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100911 As String
            Get
                Return "917100911"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917100987 As String
            Get
                Return "917100987"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101001 As String
            Get
                Return "917101001"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101380 As String
            Get
                Return "917101380"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101389 As String
            Get
                Return "917101389"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101392 As String
            Get
                Return "917101392"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101408 As String
            Get
                Return "917101408"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101449 As String
            Get
                Return "917101449"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101486 As String
            Get
                Return "917101486"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101501 As String
            Get
                Return "917101501"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101508 As String
            Get
                Return "917101508"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101554 As String
            Get
                Return "917101554"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101834 As String
            Get
                Return "917101834"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101854 As String
            Get
                Return "917101854"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101955 As String
            Get
                Return "917101955"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917101990 As String
            Get
                Return "917101990"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917103627 As String
            Get
                Return "917103627"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917103658 As String
            Get
                Return "917103658"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917103672 As String
            Get
                Return "917103672"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917105593 As String
            Get
                Return "917105593"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917105988 As String
            Get
                Return "917105988"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917106033 As String
            Get
                Return "917106033"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917106063 As String
            Get
                Return "917106063"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917106067 As String
            Get
                Return "917106067"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917106087 As String
            Get
                Return "917106087"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917106097 As String
            Get
                Return "917106097"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917106133 As String
            Get
                Return "917106133"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917107815 As String
            Get
                Return "917107815"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917107853 As String
            Get
                Return "917107853"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917107860 As String
            Get
                Return "917107860"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917107866 As String
            Get
                Return "917107866"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917107900 As String
            Get
                Return "917107900"
            End Get
        End Property
        Friend Shared ReadOnly Property ID917107959 As String
            Get
                Return "917107959"
            End Get
        End Property
    End Class

    ''' <summary>Hidden texts read as members named for their number (ID and a number).</summary>
    Friend NotInheritable Class ppc
        Friend Shared ReadOnly Property ID917100105 As String
            Get
                Return "917100105"
            End Get
        End Property
    End Class
End Namespace

''' <summary>
''' The look-ups that hide the code's field names and messages behind a key: the field name it
''' encodes and the message key are returned as given.
''' </summary>
Friend NotInheritable Class MinetraLogic
    Private Sub New()
    End Sub

    Friend NotInheritable Class Common
        Private Sub New()
        End Sub

        Friend Shared Function CodificaEnigma(ByVal Text As String, ByVal Shift As Integer) As String
            Return Text
        End Function
    End Class

    Friend NotInheritable Class Strings
        Private Sub New()
        End Sub

        Friend Shared Function MinetraFormatMessage(ByVal Key As String) As String
            Return Key
        End Function
    End Class
End Class

''' <summary>The texts the payroll import writes to its files, hidden behind members that take no number: each gives its own name.</summary>
Friend NotInheritable Class m
    Private Sub New()
    End Sub

    Friend Shared Function c() As String
        Return NameOf(c)
    End Function
    Friend Shared Function d() As String
        Return NameOf(d)
    End Function
    Friend Shared Function e() As String
        Return NameOf(e)
    End Function
    Friend Shared Function f() As String
        Return NameOf(f)
    End Function
    Friend Shared Function g() As String
        Return NameOf(g)
    End Function
    Friend Shared Function rr() As String
        Return NameOf(rr)
    End Function
    Friend Shared Function td() As String
        Return NameOf(td)
    End Function
End Class
