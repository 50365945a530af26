' A splash control that places itself inside a parent control, centres itself there, and shows one
' of three loading layouts: an image panel, a progress bar or a marquee bar. Every constructor
' hands off to psSetLayout, which picks which layout items to show, hides the control and centres
' it. It can also subscribe to the parent's ClientSizeChanged so the splash re-centres when the
' parent is resized. Show fills in the texts and then displays the control. The fields _SizeParent
' and _SizeHandled track the resize subscription, which is removed when the control moves to
' another parent or is disposed.
Namespace Controls
Public Class CTRL_LoadingSplash

    ''' <summary>
    ''' Defaults to the loading-image layout with default text alignment, and re-centres when the
    ''' parent is resized.
    ''' </summary>
    Public Sub New(ByVal Parent As Control)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        psSetLayout(Parent, eLoadingType.LoadingImage, DevExpress.Utils.HorzAlignment.Default, True)
    End Sub

    Public Sub New(ByVal Parent As Control, ByVal LoadingType As eLoadingType)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        psSetLayout(Parent, LoadingType, DevExpress.Utils.HorzAlignment.Default, True)
    End Sub

    Public Sub New(ByVal Parent As Control, ByVal LoadingType As eLoadingType, ByVal TextAlign As DevExpress.Utils.HorzAlignment)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        psSetLayout(Parent, LoadingType, TextAlign, True)
    End Sub

    ''' <summary>
    ''' When HandleParentSize is False, the splash is centred only once here; after that,
    ''' CalculateCenter must be called by hand when the parent changes size.
    ''' </summary>
    Public Sub New(ByVal Parent As Control, ByVal LoadingType As eLoadingType, ByVal TextAlign As DevExpress.Utils.HorzAlignment, ByVal HandleParentSize As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        psSetLayout(Parent, LoadingType, TextAlign, HandleParentSize)
    End Sub

#Region "Propiedades"

    Public ReadOnly Property Caption() As String
        Get
            Return _Caption
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property

    Public ReadOnly Property LoadingType() As eLoadingType
        Get
            Return _LoadingType
        End Get
    End Property

    Public ReadOnly Property ProgressValue() As Integer
        Get
            Return _ProgressValue
        End Get
    End Property

#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' The texts are set before the control is shown, so the first visible frame already carries
    ''' them; BringToFront keeps it above sibling controls added later.
    ''' </summary>
    Public Overloads Sub Show(ByVal Caption As String, ByVal Description As String)
        SetCaption(Caption)
        SetDescription(Description)

        Me.BringToFront()
        MyBase.Show()
    End Sub

    Public Sub SetCaption(ByVal Caption As String)
        _Caption = Caption
        LabelCaption.Text = _Caption
    End Sub

    Public Sub SetDescription(ByVal Description As String)
        _Description = Description
        LabelDescription.Text = _Description
    End Sub

    ''' <summary>
    ''' The value is clamped to the range 0 to 100, for example 150 becomes 100, -5 becomes 0 and 42
    ''' stays 42, and the stored value always matches what the bar shows.
    ''' </summary>
    Public Sub SetProgressValue(ByVal Value As Integer)
        Dim int As Integer = Value
        If int <= 0 Then int = 0
        If int >= 100 Then int = 100
        _ProgressValue = int
        ProgressBarControl.EditValue = int
    End Sub

    ''' <summary>
    ''' Uses the current Parent, which may differ from the one given at construction, and does
    ''' nothing while there is no parent.
    ''' </summary>
    Public Sub CalculateCenter()
        psCenter(Parent)
    End Sub

#End Region

#Region "Métodos Privados"
    Private Sub psSetLayout(ByVal Parent As Control, ByVal LoadingType As eLoadingType, ByVal TextAlign As DevExpress.Utils.HorzAlignment, ByVal HandleParentSize As Boolean)

        ' Assigning Parent adds the control to that parent's Controls; passing Nothing leaves it
        ' unparented, so the centring and resize tracking below are skipped.
        Me.Parent = Parent
        _LoadingType = LoadingType

        psLayoutVisibility()

        If Me.Parent IsNot Nothing Then
            ' Stays hidden until Show is called.
            Me.Hide()
            CalculateCenter()
            If HandleParentSize Then
                ' Only the parent given here is tracked; resizing of any later parent is not
                ' followed.
                _SizeParent = Me.Parent
                psWatchParentSize(True)
                ' These two handlers are added only once per instance, so they can detach and
                ' later re-attach the resize handler as the parent changes.
                AddHandler Me.ParentChanged, AddressOf psOwnParentChanged
                AddHandler Me.Disposed, AddressOf psOwnDisposed
            End If
        End If

        LabelCaption.Appearance.TextOptions.HAlignment = TextAlign
        LabelDescription.Appearance.TextOptions.HAlignment = TextAlign

        Me.BringToFront()

    End Sub

    Private Sub psParentSizeChanged(sender As Object, e As EventArgs)
        CalculateCenter()
    End Sub

    Private Sub psWatchParentSize(ByVal Watch As Boolean)
        ' The guard makes the calls idempotent: a request for the state already in place returns
        ' at once, so the handler is never added twice or removed when absent. It also returns
        ' once no parent is remembered, for example after disposal.
        If _SizeParent Is Nothing OrElse Watch = _SizeHandled Then Return
        If Watch Then
            AddHandler _SizeParent.ClientSizeChanged, AddressOf psParentSizeChanged
        Else
            RemoveHandler _SizeParent.ClientSizeChanged, AddressOf psParentSizeChanged
        End If
        _SizeHandled = Watch
    End Sub

    Private Sub psOwnParentChanged(sender As Object, e As EventArgs)
        ' Re-attaches only when the control is back under the original parent and not disposed;
        ' under any other parent it detaches.
        psWatchParentSize(Me.Parent Is _SizeParent AndAlso Not Me.IsDisposed)
    End Sub

    ''' <summary>
    ''' Detaches from the parent's event and drops the reference, so the parent no longer calls into
    ''' a disposed splash.
    ''' </summary>
    Private Sub psOwnDisposed(sender As Object, e As EventArgs)
        psWatchParentSize(False)
        _SizeParent = Nothing
    End Sub

    Private Sub psCenter(ByVal Parent As Control)
        If Parent IsNot Nothing Then
            ' For example, a parent client area of 800x600 and a splash of 300x100 gives a
            ' location of (250, 250). A splash larger than the parent gets negative coordinates,
            ' and halves are rounded by CInt to the nearest even number.
            Me.Location = New Point(CInt((Parent.ClientSize.Width - Me.Size.Width) / 2), CInt((Parent.ClientSize.Height - Me.Size.Height) / 2))
        End If
    End Sub

    Private Sub psLayoutVisibility()
        ' Ocultar todos los elementos
        LayoutControlItemPanel.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        LayoutControlProgress.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        LayoutControlMarquee.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        EmptySpaceItemTop.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        EmptySpaceItemBottom.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never

        ' Every item is hidden first, then the Case for the chosen type shows only its own items;
        ' only the image layout also uses the top and bottom spacers.
        Select Case LoadingType
            Case eLoadingType.LoadingImage
                ' Mostrar los elementos para panel de carga
                LayoutControlItemPanel.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                EmptySpaceItemTop.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                EmptySpaceItemBottom.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            Case eLoadingType.ProgressBar
                ' Mostrar lo elementos para barra de progreso normal
                LayoutControlProgress.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            Case eLoadingType.MarqueeProgressBar
                ' Mostrar los elementos para barra de progreso infinita
                LayoutControlMarquee.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
        End Select
    End Sub
#End Region


    Private _Caption As String
    Private _Description As String
    Private _LoadingType As eLoadingType
    Private _ProgressValue As Integer
    Private _SizeParent As Control
    ''' <summary>
    ''' True while psParentSizeChanged is attached to _SizeParent.ClientSizeChanged.
    ''' </summary>
    Private _SizeHandled As Boolean

#Region "Enums"
    ''' <summary>
    ''' Only the first three names have distinct values; every other name is an alias equal to one
    ''' of them, so psLayoutVisibility treats it exactly like its target.
    ''' </summary>
    Enum eLoadingType
        LoadingImage
        ProgressBar
        MarqueeProgressBar
        ''' <summary>The loading image on a panel, as the satellites name it.</summary>
        Panel = LoadingImage
        ''' <summary>The loading styles Guardata names: its progress bar, else the loading image.</summary>
        eProgress = ProgressBar
        Regular = LoadingImage
        ''' <summary>The loading image, as the eBook windows name it.</summary>
        eBook = LoadingImage
        Square = LoadingImage
        Spring = LoadingImage
        SpinerPolygon = LoadingImage
        eVertical = LoadingImage
        eCircleColors = LoadingImage
        eChargingOneTask = LoadingImage
        GetView = LoadingImage
        TypeCube = LoadingImage
        Specific = LoadingImage
        ''' <summary>The loading styles AuditaNET's windows name: its progress bars and marquee, else the loading image.</summary>
        Progress = ProgressBar
        ltProgressBar = ProgressBar
        SplashProgress = ProgressBar
        Progressive = ProgressBar
        OfflineProgressBar = ProgressBar
        NormalBar = ProgressBar
        Marquee = MarqueeProgressBar
        WaitForm = LoadingImage
        oLoadingLines = LoadingImage
        withOutCancel = LoadingImage
        WaitAnimation = LoadingImage
        Start = LoadingImage
        Standard = LoadingImage
        SplashCenter = LoadingImage
        Simple = LoadingImage
        OnlyFormControls = LoadingImage
        Nubes = LoadingImage
        Normal = LoadingImage
        Ninguno = LoadingImage
        LOADING = LoadingImage
        KeepWaitDialog = LoadingImage
        InferiorLabelImportStructure = LoadingImage
        [Default] = LoadingImage
        DEFULAT = LoadingImage
        CenterParent = LoadingImage
        Background = LoadingImage
        Angular = LoadingImage
        Always = LoadingImage
        Common = LoadingImage
    End Enum
#End Region

End Class
End Namespace
