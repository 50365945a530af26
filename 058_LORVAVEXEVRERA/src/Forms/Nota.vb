' Shows a small note editor beside a given control and stores one note per form and control in
' TNotas_Configuracion. Load places the window, fills an in-memory table with every note row for
' the control's form, and shows the stored note for the key of form name plus control name plus
' optional index. OK adds or edits that row and disposes the form. The Disposed handler then sends
' pending changes through the data adapter, so Load must run first. A shared helper checks for a
' non-empty note with its own query.
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
Public Class Nota

    Private m_Ctrl As Control
    Private m_Usuario As CLS_USUARIO
    Private m_Idx As String = String.Empty
    Private m_Msg As String = String.Empty

    ''' <summary>
    ''' Composite key set in Load and reused by OK, so both always address the same row.
    ''' </summary>
    Private m_Formulario, m_Index As String
    Private m_Data As CLS_DATA
    Private m_Ds As System.Data.DataSet
    ''' <summary>
    ''' Set by CheckNota when the key is already stored; OK uses it to choose between updating and
    ''' inserting.
    ''' </summary>
    Private m_ExisteNota As Boolean = False

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal ctrl As Control)
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        m_Ctrl = ctrl
        Me.ShowInTaskbar = False
    End Sub

    Public Sub New(ByVal ctrl As Control, xusr As CLS_USUARIO)
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        m_Ctrl = ctrl
        m_Usuario = xusr
        Me.ShowInTaskbar = False
    End Sub

    Public Sub New(ByVal ctrl As Control, xusr As CLS_USUARIO, ByVal idx As String)
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        m_Ctrl = ctrl
        m_Idx = idx
        m_Usuario = xusr
        Me.ShowInTaskbar = False
    End Sub

    ''' <summary>
    ''' Only this overload fills m_Msg; with the others Load clears the text box before CheckNota
    ''' looks for a stored note.
    ''' </summary>
    Public Sub New(ByVal ctrl As Control, ByVal msg As String)
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        m_Ctrl = ctrl
        Me.txt_Nota.Text = msg
        m_Msg = msg
        Me.ShowInTaskbar = False
    End Sub

#End Region

#Region " Procedimientos de agregado de Código "

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.Dispose(True)
    End Sub

    Private Sub Nota_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xpk(1) As DataColumn

        Dim xLoc As Point = Nothing
        ' The control must already sit on a form, because the position and the query both come
        ' from that form.
        Dim xfrm As Form = m_Ctrl.FindForm()
        Dim frmx, frmy As Integer
        frmx = xfrm.Location.X
        frmy = xfrm.Location.Y
        xLoc = ExtractLocation_Global(m_Ctrl)
        xLoc.X = xLoc.X + frmx 'ajuste para el borde izquierdo
        ' Example: control at (100,40) within its form, form at (200,300), popup height 120 gives
        ' X=300 and Y=40+(300-60+5)=285.
        xLoc.Y = xLoc.Y + ((frmy - Me.Height / 2) + 5) 'ajuste de altura del form para centrar en la mitad del control

        Me.StartPosition = FormStartPosition.Manual
        Me.Location = xLoc

        'SETEO DE LA CONEXION PARA CONSULTAR
        Me.m_Data = New CLS_DATA([GLOBAL].CONFIG.CONN_STRING_PASS)
        Me.m_Ds = New System.Data.DataSet("ds_Nota")
        ' Only this form's rows are loaded, with single quotes doubled inside the literal.
        m_Data.SetDataAdapter_("SELECT * FROM TNotas_Configuracion WHERE Formulario = '" & xfrm.Name.Replace("'", "''") & "'")
        m_Data.DataAdapter.Fill(Me.m_Ds, "TNotas_Configuracion")

        If m_Ds.Tables.Count > 0 Then
            xpk(0) = Me.m_Ds.Tables("TNotas_Configuracion").Columns("Formulario")
            xpk(1) = Me.m_Ds.Tables("TNotas_Configuracion").Columns("Index")
            ' A key of Formulario plus Index lets Rows.Find take the two values as one lookup.
            Me.m_Ds.Tables("TNotas_Configuracion").PrimaryKey = xpk
        End If

        Me.txt_Nota.Text = m_Msg
        m_Formulario = m_Ctrl.FindForm.Name
        ' Example: control "txtCliente" with idx "2" gives the index "txtCliente2".
        m_Index = m_Ctrl.Name & m_Idx
        CheckNota()
        If Not (m_Usuario Is Nothing) Then
            Dim nivel As Integer = m_Usuario.Nivel
        End If

    End Sub

    ''' <summary>
    ''' Recurses up the parent chain until the parent has the form's name, adding each Location on
    ''' the way back. For example, a button at (10,5) inside a panel at (50,20) gives (60,25). After
    ''' an error it returns whatever locForm holds.
    ''' </summary>
    Private Function ExtractLocation_Global(ByVal ctrl As Control) As Point
        Dim locForm, locControl, locResult As Point
        locResult = New Point
        Try
            If ctrl.Parent.Name = ctrl.FindForm.Name Then
                locControl = ctrl.Location
                locResult.X = locControl.X
                locResult.Y = locControl.Y
                locForm = locResult
            Else
                locResult = ExtractLocation_Global(ctrl.Parent)
                locResult.X += ctrl.Location.X
                locResult.Y += ctrl.Location.Y
                locForm = locResult
            End If
        Catch ex As Exception
            MessageBox.Show("Error 362 al extraer localización: " & ex.Message)
        End Try
        Return locForm
    End Function

    Private Sub CheckNota()
        Dim row As DataRow
        Dim cols(1) As String
        Try
            cols(0) = m_Ctrl.FindForm().Name.Trim
            cols(1) = m_Ctrl.Name.Trim() & m_Idx
            ' Values are matched to the key columns in order. With no match, the text box keeps
            ' m_Msg and m_ExisteNota stays False.
            row = Me.m_Ds.Tables("TNotas_Configuracion").Rows.Find(cols)
            If row Is Nothing Then
                Exit Sub
            Else
                Me.txt_Nota.Text = row("Nota")
                Me.m_ExisteNota = True
            End If
        Catch ex As Exception
            MessageBox.Show("Error 363 al chequear nota: " & ex.Message)
        End Try
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim row As DataRow
        Dim cols(1) As String
        Try
            ' A new note becomes an added row; an existing one is found again by key and edited in
            ' place.
            If Not Me.m_ExisteNota Then
                row = Me.m_Ds.Tables("TNotas_Configuracion").NewRow()
                row("Formulario") = Me.m_Formulario
                row("Index") = Me.m_Index
                row("Nota") = Me.txt_Nota.Text.Trim
                Me.m_Ds.Tables("TNotas_Configuracion").Rows.Add(row)
            Else
                cols(0) = m_Formulario
                cols(1) = m_Index
                row = Me.m_Ds.Tables("TNotas_Configuracion").Rows.Find(cols)
                row("Nota") = Me.txt_Nota.Text.Trim
            End If
            Me.txt_Nota.Focus()
            ' Disposing raises Disposed, which runs GuardarNota and writes the change to the
            ' database.
            Me.Dispose(True)
        Catch ex As Exception
            MessageBox.Show("Error 364 al aceptar nota: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Also runs after Cancel, but then no rows have changed. AcceptChanges marks saved rows
    ''' unchanged so they are not sent again.
    ''' </summary>
    Private Sub GuardarNota(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        Try
            m_Data.DataAdapter.Update(Me.m_Ds.Tables("TNotas_Configuracion"))
            Me.m_Ds.Tables("TNotas_Configuracion").AcceptChanges()
        Catch ex As Exception
            MessageBox.Show("Error 365 al guardar nota: " & ex.Message)
            Exit Sub
        End Try
    End Sub

#End Region

#Region " Funciones "

    ''' <summary>
    ''' Returns True only when a row exists for the control and index and its Nota is not empty. Any
    ''' exception, such as a missing table, gives False.
    ''' </summary>
    Public Shared Function ExisteNota_(ByVal xControl As Control, ByVal xIndex As String) As Boolean
        Dim dataAccess As CLS_DATA
        Dim ds As DataSet
        Dim cols(1) As String
        Try
            cols(0) = xControl.FindForm().Name.Trim
            cols(1) = xControl.Name.Trim() & xIndex
            dataAccess = New CLS_DATA()

            dataAccess.SetConnection_([GLOBAL].CONFIG.CONN_STRING_PASS)
            dataAccess.SetDataAdapter_("SELECT * FROM TNotas_Configuracion WHERE Formulario = '" & cols(0).Replace("'", "''") & "' AND [Index] = '" & cols(1).Replace("'", "''") & "'")

            ds = New DataSet
            dataAccess.DataAdapter.Fill(ds)

            If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 AndAlso ds.Tables(0).Rows(0)("Nota") <> String.Empty Then
                Return True
            Else
                Return False
            End If

        Catch
            Return False
        End Try
    End Function

#End Region

End Class
End Namespace
