' These classes carry the outcome of asynchronous calls to their completion handlers. Each one
' takes an object array of returned values plus the error, cancelled flag and user state, passing
' the last three to AsyncCompletedEventArgs. Every property first calls RaiseExceptionIfNecessary,
' which throws if the call failed or was cancelled, and then casts one array element. Most classes
' read only element 0. ValidateArticulo69BCompletedEventArgs and
' ValidateArticulo69CompletedEventArgs read many positions, so whoever fills the array must place
' each value at the index its property reads.
Option Strict Off
Option Explicit On

Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.com.facturak.www
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class FoliosIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the returned values in position order, with element 0 as the main value. It is set
        ''' once in the constructor and never reassigned, so every property read sees the same
        ''' array.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Being Friend, only code in the same assembly can build this object. A non-Nothing
        ''' exception marks the call as failed, and cancelled marks it as cancelled. Either one
        ''' makes every property read below throw.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base must receive exception and cancelled here, because
            ' RaiseExceptionIfNecessary later reads the base Error and Cancelled values set by
            ' this call.
            MyBase.New(exception, cancelled, userState)
            ' The array reference is kept as is. The constructor does no null or length check, so
            ' a Nothing or short array only fails when a property reads it.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' If Error is set, this throws a TargetInvocationException with Error as its inner
                ' exception. If Cancelled is True, it throws an InvalidOperationException.
                ' Otherwise it returns and the cast below runs.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to String goes through the Visual Basic conversion rules, so a
                ' Nothing element gives Nothing and a non-string element is converted to text; an
                ' Integer 5 would come back as "5".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class GetCFDIsXFechasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The result array reaches the base class only through this field; the base keeps just
            ' the error, cancellation and user state.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' A DataTable is a reference type, so this is a plain reference cast. Nothing
                ' passes through as Nothing, and an element of any other type throws
                ' InvalidCastException. The caller gets the stored table itself, so changes made
                ' to it show on later reads.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class GetComprobantePDFCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' The failure check is repeated on every read, so on a cancelled call each read of
                ' Result throws, not just the first.
                Me.RaiseExceptionIfNecessary
                ' The stored byte array itself is returned. A Nothing element yields Nothing,
                ' which a caller writing the bytes out must handle. Changing the bytes alters what
                ' later reads of Result return.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class GetFull69BCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 must be a DataTable or Nothing; an element holding a DataSet or other
                ' container throws InvalidCastException here.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class GetFull69CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading Result on a call that completed without error or cancellation never
                ' throws from the check above, but the cast can still fail if element 0 has
                ' another type.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class GetHistorialArticulo69BExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No copy of the results array is taken, so code that still holds the array and
            ' replaces element 0 changes what Result returns.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Each read repeats the same cast and returns the same table reference; reading
                ' twice does not give two independent tables.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class GetHistorialArticulo69ExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' A results array with no elements makes this read throw IndexOutOfRangeException
                ' even though the call itself reported no error.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class GetReportInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ReportInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' This is a reference cast to CLS_ReportInfo. Nothing is returned unchanged, and
                ' an element of an unrelated type throws InvalidCastException.
                Return CType(Me.results(0),CLS_ReportInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class GetStatusForRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Result can only be read after confirming that Error is Nothing and Cancelled is
                ' False; otherwise the check throws before any value is returned.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to Integer uses the Visual Basic conversions. Nothing becomes
                ' 0, so a missing value can't be told apart from a real 0. A string "12" becomes
                ' 12, and a Double 2.5 rounds to 2 by round-half-to-even. A non-numeric string
                ' throws InvalidCastException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The string conversion returns Nothing for a Nothing element instead of an empty
                ' string, so callers comparing text should allow for Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ImportXMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array's length is not checked here; a zero-length array is accepted and only
            ' fails when Result reads element 0.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ImportResultInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' This is a reference cast to CLS_ImportResultInfo. A wrong type throws
                ' InvalidCastException rather than returning Nothing.
                Return CType(Me.results(0),CLS_ImportResultInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class UploadRPTFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' As with any Integer conversion from Object, a string element "7" yields 7 and a
                ' Boolean True yields -1 under Visual Basic rules, so the element's stored type
                ' affects the number returned.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateArticulo69BByListExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Articulo69Bresponse()
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 must already be an Articulo69Bresponse array, or an array whose
                ' element type derives from it. An Object() holding such items is not converted
                ' and throws InvalidCastException.
                Return CType(Me.results(0),Articulo69Bresponse())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateArticulo69BCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' This class reads positions 0 through 21, so the array must hold at least 22 elements
            ' for every property to work. A shorter array only breaks the properties whose index
            ' lies past its end.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The Boolean conversion turns Nothing into False, any nonzero number into True,
                ' and the strings "True" and "False" into their values. Other strings throw
                ' InvalidCastException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property RazonSocial() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Each property here is tied to one fixed index. Inserting or reordering values in
                ' the array shifts every later property onto the wrong value without any error, as
                ' long as the types still convert.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property InfoSATpresunto() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Text positions 2 through 5 return Nothing when the element is Nothing, so an
                ' absent entry reaches callers as Nothing rather than an empty string.
                Return CType(Me.results(2),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property InfoDOFpresunto() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(3),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property InfoDesvirtuaron() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(4),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property InfoDefinitivo() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaSATpresunto() As Date
            Get
                Me.RaiseExceptionIfNecessary
                ' The Date conversion turns Nothing into the default Date, midnight on 1 January
                ' of year 1, so that value means the element was empty. A string element is parsed
                ' as a date, and one that can't be parsed throws InvalidCastException.
                Return CType(Me.results(6),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaDOFpresunto() As Date
            Get
                Me.RaiseExceptionIfNecessary
                ' Positions 6 through 11 all go through the same Date conversion, so each can
                ' return the default Date when its element is Nothing.
                Return CType(Me.results(7),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaSATdesvirtuaron() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(8),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaDOFdesvirtuaron() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(9),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaSATdefinitivo() As Date
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 10 is read as a Date here but as text in the sibling
                ' ValidateArticulo69CompletedEventArgs layout, which uses a different index map.
                Return CType(Me.results(10),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaDOFdefinitivo() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(11),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property IsArticulo69() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 12 goes through the Boolean conversion, so an absent value reads as
                ' False, not as an error.
                Return CType(Me.results(12),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property HasError() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' This flag comes from position 13 of the returned values and is separate from the
                ' base Error. A True here does not make RaiseExceptionIfNecessary throw, so
                ' callers must test both.
                Return CType(Me.results(13),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 14 is returned as text and may be Nothing even when HasError is True.
                Return CType(Me.results(14),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Tipo() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Tipo sits at position 15 here but at position 2 in
                ' ValidateArticulo69CompletedEventArgs, so same-named properties across these
                ' classes don't share indexes.
                Return CType(Me.results(15),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Infosentenciafavorable() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(16),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaSATsentenciafavorable() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Although it is named like the Date properties above, this position is returned
                ' as a String with no date parsing, so its format is whatever text the element
                ' holds.
                Return CType(Me.results(17),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Infosentenciafavorable2() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(18),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaDOFsentenciafavorable() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 19 is also returned as unparsed text, like position 17.
                Return CType(Me.results(19),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Fha_Cambio_SAT() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 20 is returned as a String, not a Date, so callers needing a date must
                ' parse it themselves.
                Return CType(Me.results(20),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Fha_Cambio_Doc() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 21 is the highest read in this class and sets the 22-element minimum for
                ' the array.
                Return CType(Me.results(21),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateArticulo69BExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Articulo69Bresponse
            Get
                Me.RaiseExceptionIfNecessary
                ' This reads a single Articulo69Bresponse, not an array. An element holding an
                ' array of them throws InvalidCastException here.
                Return CType(Me.results(0),Articulo69Bresponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateArticulo69ByDTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The check above runs before the index is touched, so a failed call with a
                ' Nothing array throws the wrapped error rather than a NullReferenceException.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateArticulo69ByListExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Articulo69response()
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 must be an Articulo69response array; an array of Articulo69Bresponse
                ' does not convert and throws InvalidCastException.
                Return CType(Me.results(0),Articulo69response())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateArticulo69CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' This class reads positions 0 through 10, so the array needs at least 11 elements for
            ' every property to work.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Result at position 0 uses the Boolean conversion, so an empty element reads as
                ' False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property RazonSocial() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' RazonSocial sits at position 1 here, as it does in
                ' ValidateArticulo69BCompletedEventArgs; most other shared names use different
                ' indexes.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Tipo() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Persona() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 3 is returned as text with no conversion beyond the Visual Basic string
                ' rules.
                Return CType(Me.results(3),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaInicial() As Date
            Get
                Me.RaiseExceptionIfNecessary
                ' Positions 4 and 5 return the default Date of year 1 when their element is
                ' Nothing, so that value signals an absent date rather than a real one.
                Return CType(Me.results(4),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FechaPublicacion() As Date
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(5),Date)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property IsArticulo69() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' IsArticulo69 is at position 6 here, but at 12 in the other multi-value class.
                Return CType(Me.results(6),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property HasError() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' HasError at position 7 reports a failure inside the returned values and is
                ' independent of the base Error that the check above inspects.
                Return CType(Me.results(7),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Position 8 holds the text that goes with HasError; it can be Nothing.
                Return CType(Me.results(8),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Fha_Cambio_SAT() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Unlike the Date properties at positions 4 and 5, position 9 is returned as
                ' unparsed text.
                Return CType(Me.results(9),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Fha_Cambio_Doc() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 10 is the highest read in this class, so an array of 11 or more elements
                ' is required.
                Return CType(Me.results(10),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateArticulo69ExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Articulo69response
            Get
                Me.RaiseExceptionIfNecessary
                ' This reads a single Articulo69response; a Nothing element is returned as
                ' Nothing.
                Return CType(Me.results(0),Articulo69response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateSATRequirementsDetalladoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 must be a DataTable or Nothing; any other type throws
                ' InvalidCastException once the check passes.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateSATRequirementsWebServiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The check throws TargetInvocationException for a failed call, so handlers that
                ' expect the original exception type must unwrap InnerException.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The String conversion applies to whatever element 0 holds. A non-string value
                ' such as a byte array would go through the Visual Basic string rules rather than
                ' a plain cast.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Partial Class ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other DataTable results, the stored table is returned by reference,
                ' so every reader shares and can modify the same instance.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
End Namespace
