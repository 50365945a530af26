Partial Public NotInheritable Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainRibbonForm))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem12 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem25 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem13 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem13 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip14 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem27 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem14 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem28 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip15 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem29 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem15 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem30 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip16 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem31 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem16 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem32 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip17 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem33 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem17 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem34 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip18 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem35 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem18 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem18 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem36 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip19 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem37 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem19 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem19 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem38 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip20 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem39 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem20 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem20 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem40 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip21 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem41 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem21 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem21 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem42 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip22 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem43 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem22 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem22 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem44 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip23 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem45 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem23 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem23 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem46 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip24 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem47 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem24 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem24 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem48 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip25 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem49 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem25 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem25 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem50 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip26 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem51 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem26 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem26 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem52 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip27 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem53 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem27 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem27 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem54 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip28 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem55 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem28 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem28 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem56 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip29 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem57 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem29 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem29 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem58 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip30 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem59 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem30 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem30 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem60 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip31 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem61 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem31 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem31 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem62 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip32 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem63 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem32 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem32 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem64 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip33 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem65 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem33 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem33 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem66 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip34 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem67 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem34 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem68 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip35 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem69 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem35 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem35 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem70 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip36 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem71 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem36 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem36 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem72 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip37 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem73 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem37 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem37 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem74 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip38 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem75 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem38 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem38 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem76 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip39 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem77 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem39 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem39 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem78 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip40 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem79 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem40 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem40 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem80 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip41 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem81 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem41 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem41 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem82 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip42 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem83 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem42 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem42 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem84 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip43 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem85 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem43 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem43 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem86 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip44 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem87 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem44 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem44 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem88 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip45 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem89 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem45 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem45 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem90 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip46 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem91 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem46 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem46 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem92 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip47 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem93 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem47 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem47 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem94 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip48 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem95 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem48 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem48 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem96 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip49 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem97 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem49 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem49 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem98 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip50 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem99 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem50 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem50 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem100 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip51 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem101 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem51 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem51 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem102 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip52 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem103 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem52 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem52 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem104 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip53 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem105 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem53 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem53 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem106 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip54 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem107 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem54 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem54 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem108 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip55 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem109 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem55 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem55 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem110 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.MainRibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.RibbonPopupMenuDatos = New DevExpress.XtraBars.PopupMenu(Me.Components)
        Me.SubItemB = New DevExpress.XtraBars.BarSubItem()
        Me.SyterenCFDIButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SyterenVouchersButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SyterenExpedientesButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SyterenCobrosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SyterenFacturasButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonBa = New DevExpress.XtraBars.BarButtonItem()
        Me.SyterenDocumentosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SyterenCartasButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SyterenReportesButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonFa = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportarComprobantesButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportarDocumentosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ControlAduanalButton = New DevExpress.XtraBars.BarButtonItem()
        Me.NotasCreditoPendientesButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ComplementariosSyterenButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ConfiguracionPOSButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonW = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonZ = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonKa = New DevExpress.XtraBars.BarButtonItem()
        Me.CategoriasCatalogosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonOa = New DevExpress.XtraBars.BarButtonItem()
        Me.NominaButton = New DevExpress.XtraBars.BarButtonItem()
        Me.XmlsButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ReportesButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SubItemC = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem13 = New DevExpress.XtraBars.BarSubItem()
        Me.CatalogosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.InformacionButton = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem36 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem48 = New DevExpress.XtraBars.BarButtonItem()
        Me.SubItemF = New DevExpress.XtraBars.BarSubItem()
        Me.SubItemG = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        Me.PackagesButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ConfiguracionMinutarioButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ProcesarMinutarioButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ProcesarServiciosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonU = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonX = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonUa = New DevExpress.XtraBars.BarButtonItem()
        Me.BonificacionesMaestrosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SubItemH = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonV = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonCa = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonQa = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem153 = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonSa = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem160 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem161 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem181 = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SubItemI = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem41 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem47 = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonVa = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem147 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem149 = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem133 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem35 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem40 = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonGa = New DevExpress.XtraBars.BarButtonItem()
        Me.ArticulosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.AccessMovimientosButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportacionMovimientosDefinidoButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportacionMovimientosNoDefinidoButton = New DevExpress.XtraBars.BarButtonItem()
        Me.WBSButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonY = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem39 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem42 = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonHa = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonIa = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonJa = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem151 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem162 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem165 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem166 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem167 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem179 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem180 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem182 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem155 = New DevExpress.XtraBars.BarButtonItem()
        Me.SubItemK = New DevExpress.XtraBars.BarSubItem()
        Me.ExportarFacturasButton = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem66 = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonT = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonDa = New DevExpress.XtraBars.BarButtonItem()
        Me.NewOperationItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem134 = New DevExpress.XtraBars.BarSubItem()
        Me.ReportsMenu2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem163 = New DevExpress.XtraBars.BarButtonItem()
        Me.ConfigMenu2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem164 = New DevExpress.XtraBars.BarButtonItem()
        Me.UsersMenu = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem168 = New DevExpress.XtraBars.BarButtonItem()
        Me.SessionMenu2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem169 = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportMenu2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem170 = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportMenu2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem171 = New DevExpress.XtraBars.BarButtonItem()
        Me.SupportMenu = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem172 = New DevExpress.XtraBars.BarButtonItem()
        Me.HelpMenu2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem174 = New DevExpress.XtraBars.BarButtonItem()
        Me.AdminMenu2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem175 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem176 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem177 = New DevExpress.XtraBars.BarButtonItem()
        Me.ShortcutsMenu2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem178 = New DevExpress.XtraBars.BarButtonItem()
        Me.Image16x16_Data = New DevExpress.Utils.ImageCollection(Me.Components)
        Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem23 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem24 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem25 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarStaticItem2 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarStaticItem3 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarStaticItem4 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarButtonItem56 = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonEa = New DevExpress.XtraBars.BarButtonItem()
        Me.SubItemJ = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem184 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem185 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem186 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem187 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem188 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem189 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem190 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem191 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem192 = New DevExpress.XtraBars.BarSubItem()
        Me.ViewMenu = New DevExpress.XtraBars.BarSubItem()
        Me.ToolsMenu = New DevExpress.XtraBars.BarSubItem()
        Me.WindowMenu = New DevExpress.XtraBars.BarSubItem()
        Me.OpenItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SaveItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PrintItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ReportItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ConfigItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExitItem = New DevExpress.XtraBars.BarButtonItem()
        Me.Image32x32_Data = New DevExpress.Utils.ImageCollection(Me.Components)
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.MenuPrincipalPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup8 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup9 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup10 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AerolineasPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.BoletosPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ConceptosExtrasPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SyterenPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.SyterenCxCPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.MainPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.CatalogosPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SecondPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.SecondPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonStatusBar1 = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.ButtonAa = New DevExpress.XtraBars.BarButtonItem()
        Me.lfDefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.Components)
        CType(Me.MainRibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonPopupMenuDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image16x16_Data, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image32x32_Data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'MainRibbonControl
        Me.MainRibbonControl.ApplicationButtonDropDownControl = Me.RibbonPopupMenuDatos
        Me.MainRibbonControl.ApplicationIcon = CType(resources.GetObject("ribbon.ApplicationIcon"), System.Drawing.Bitmap)
        Me.MainRibbonControl.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory("Herramientas", New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")), New DevExpress.XtraBars.BarManagerCategory("Extras", New System.Guid("b7a44f9c-8d92-4e41-93e3-5bc64ed04ce3")), New DevExpress.XtraBars.BarManagerCategory("Elaborar", New System.Guid("e7be6362-c262-4a79-9a7b-5e6fa10bc675"))})
        Me.MainRibbonControl.ExpandCollapseItem.Id = 0
        Me.MainRibbonControl.Images = Me.Image16x16_Data
        Me.MainRibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {
            Me.MainRibbonControl.ExpandCollapseItem, Me.BarButtonItem5, Me.BarButtonItem6, Me.BarButtonItem7, Me.BarButtonItem8, Me.BarButtonItem9, Me.BarButtonItem10,
            Me.CatalogosButton, Me.InformacionButton, Me.SyterenCFDIButton, Me.SyterenVouchersButton, Me.SyterenExpedientesButton, Me.SyterenCobrosButton,
            Me.SyterenFacturasButton, Me.SyterenDocumentosButton, Me.SyterenCartasButton, Me.BarButtonItem23, Me.BarButtonItem24, Me.BarButtonItem25,
            Me.BarStaticItem1, Me.BarStaticItem2, Me.BarStaticItem3, Me.BarStaticItem4, Me.BarButtonItem35, Me.BarButtonItem36, Me.BarSubItem13,
            Me.SyterenReportesButton, Me.BarButtonItem39, Me.BarButtonItem40, Me.BarButtonItem41, Me.BarButtonItem42, Me.ExportarComprobantesButton,
            Me.ArticulosButton, Me.ImportarDocumentosButton, Me.ControlAduanalButton, Me.BarButtonItem47, Me.BarButtonItem48, Me.AccessMovimientosButton,
            Me.NotasCreditoPendientesButton, Me.ImportacionMovimientosDefinidoButton, Me.ImportacionMovimientosNoDefinidoButton, Me.BarButtonItem56,
            Me.PackagesButton, Me.ExportarFacturasButton, Me.ComplementariosSyterenButton, Me.ConfiguracionMinutarioButton, Me.ProcesarMinutarioButton,
            Me.ProcesarServiciosButton, Me.BarButtonItem66, Me.WBSButton, Me.ConfiguracionPOSButton, Me.ButtonT, Me.ButtonU, Me.ButtonV, Me.ButtonW,
            Me.ButtonX, Me.ButtonY, Me.ButtonZ, Me.ButtonBa, Me.ButtonCa, Me.ButtonDa, Me.ButtonEa, Me.SubItemB, Me.SubItemC, Me.BarSubItem133,
            Me.BarSubItem134, Me.ButtonFa, Me.SubItemJ, Me.SubItemF, Me.SubItemG, Me.SubItemH, Me.SubItemI, Me.ButtonGa, Me.SubItemK, Me.ButtonHa,
            Me.ButtonIa, Me.ButtonJa, Me.ButtonKa, Me.BarButtonItem147, Me.CategoriasCatalogosButton, Me.BarButtonItem149, Me.ButtonOa, Me.BarButtonItem151,
            Me.ButtonQa, Me.BarButtonItem153, Me.ButtonSa, Me.BarButtonItem155, Me.ButtonUa, Me.ButtonVa, Me.NominaButton, Me.XmlsButton,
            Me.BarButtonItem160, Me.BarButtonItem161, Me.BarButtonItem162, Me.BarButtonItem163, Me.BarButtonItem164, Me.BarButtonItem165,
            Me.BarButtonItem166, Me.BarButtonItem167, Me.BarButtonItem168, Me.BarButtonItem169, Me.BarButtonItem170, Me.BarButtonItem171,
            Me.BarButtonItem172, Me.ReportesButton, Me.BarButtonItem174, Me.BarButtonItem175, Me.BarButtonItem176, Me.BarButtonItem177,
            Me.BarButtonItem178, Me.BarButtonItem179, Me.BarButtonItem180, Me.BarButtonItem181, Me.BarButtonItem182, Me.BonificacionesMaestrosButton,
            Me.BarSubItem184, Me.BarSubItem185, Me.BarSubItem186, Me.BarSubItem187, Me.BarSubItem188, Me.BarSubItem189, Me.BarSubItem190,
            Me.BarSubItem191, Me.BarSubItem192, Me.ViewMenu, Me.ToolsMenu, Me.WindowMenu, Me.ReportsMenu2, Me.ConfigMenu2, Me.UsersMenu,
            Me.SessionMenu2, Me.ExportMenu2, Me.ImportMenu2, Me.SupportMenu, Me.HelpMenu2, Me.AdminMenu2, Me.ShortcutsMenu2, Me.NewOperationItem,
            Me.OpenItem, Me.SaveItem, Me.PrintItem, Me.SearchItem, Me.ExportItem, Me.ReportItem, Me.ImportItem, Me.ConfigItem, Me.ExitItem})
        Me.MainRibbonControl.LargeImages = Me.Image32x32_Data
        Me.MainRibbonControl.Location = New System.Drawing.Point(0, 0)
        Me.MainRibbonControl.MaxItemId = 223
        Me.MainRibbonControl.Name = "ribbon"
        Me.MainRibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1, Me.MenuPrincipalPage, Me.RibbonPage2, Me.AerolineasPage, Me.SyterenPage, Me.MainPage2, Me.SecondPage})
        Me.MainRibbonControl.Size = New System.Drawing.Size(1366, 143)
        Me.MainRibbonControl.StatusBar = Me.RibbonStatusBar1
        'RibbonPopupMenuDatos
        Me.RibbonPopupMenuDatos.ItemLinks.Add(Me.SubItemB)
        Me.RibbonPopupMenuDatos.ItemLinks.Add(Me.SubItemC)
        Me.RibbonPopupMenuDatos.ItemLinks.Add(Me.BarSubItem133)
        Me.RibbonPopupMenuDatos.ItemLinks.Add(Me.BarSubItem134)
        Me.RibbonPopupMenuDatos.Name = "RibbonPopupMenuDatos"
        Me.RibbonPopupMenuDatos.Ribbon = Me.MainRibbonControl
        'SubItemB
        Me.SubItemB.Caption = "Syteren"
        Me.SubItemB.Id = 131
        Me.SubItemB.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SyterenCFDIButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SyterenVouchersButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SyterenExpedientesButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SyterenCobrosButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SyterenFacturasButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonBa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SyterenDocumentosButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SyterenCartasButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SyterenReportesButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonFa),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ExportarComprobantesButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ImportarDocumentosButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ControlAduanalButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(CType((DevExpress.XtraBars.BarLinkUserDefines.Caption Or DevExpress.XtraBars.BarLinkUserDefines.PaintStyle), DevExpress.XtraBars.BarLinkUserDefines), Me.NotasCreditoPendientesButton, "", False, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.Caption),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ComplementariosSyterenButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ConfiguracionPOSButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonW, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonZ, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonKa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CategoriasCatalogosButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonOa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.NominaButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.XmlsButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ReportesButton, "")})
        Me.SubItemB.Name = "BarSubItem1"
        'SyterenCFDIButton
        Me.SyterenCFDIButton.Caption = "Procesar Facturas Egresos"
        Me.SyterenCFDIButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.SyterenCFDIButton.Id = 16
        Me.SyterenCFDIButton.ImageOptions.LargeImageIndex = 13
        Me.SyterenCFDIButton.Name = "SyterenCFDIButton"
        ToolTipTitleItem1.Text = "Procesar Facturas Egresos"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Procesa las Facturas Syteren Provenientes de Contabilidad"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Presione F1 para obtener ayuda."
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SyterenCFDIButton.SuperTip = SuperToolTip1
        'SyterenVouchersButton
        Me.SyterenVouchersButton.Caption = "Procesar Vouchers"
        Me.SyterenVouchersButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.SyterenVouchersButton.Id = 17
        Me.SyterenVouchersButton.ImageOptions.LargeImageIndex = 14
        Me.SyterenVouchersButton.Name = "SyterenVouchersButton"
        ToolTipTitleItem3.Text = "Procesar Vouchers"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Elabora los Vouchers de Pago"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Presione F1 para obtener ayuda."
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.SyterenVouchersButton.SuperTip = SuperToolTip2
        'SyterenExpedientesButton
        Me.SyterenExpedientesButton.Caption = "Expedientes"
        Me.SyterenExpedientesButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.SyterenExpedientesButton.Id = 18
        Me.SyterenExpedientesButton.ImageOptions.LargeImageIndex = 9
        Me.SyterenExpedientesButton.Name = "SyterenExpedientesButton"
        ToolTipTitleItem5.Text = "Expedientes"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Consulta de Expedientes"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Presione F1 para obtener ayuda."
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.SyterenExpedientesButton.SuperTip = SuperToolTip3
        'SyterenCobrosButton
        Me.SyterenCobrosButton.Caption = "Cuentas por Cobrar"
        Me.SyterenCobrosButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.SyterenCobrosButton.Id = 19
        Me.SyterenCobrosButton.ImageOptions.LargeImageIndex = 16
        Me.SyterenCobrosButton.Name = "SyterenCobrosButton"
        ToolTipTitleItem7.Text = "Cuentas por Cobrar"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Consulta de Cuentas por Cobrar"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Presione F1 para obtener ayuda."
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.SyterenCobrosButton.SuperTip = SuperToolTip4
        'SyterenFacturasButton
        Me.SyterenFacturasButton.Caption = "Facturas"
        Me.SyterenFacturasButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.SyterenFacturasButton.Id = 20
        Me.SyterenFacturasButton.ImageOptions.LargeImageIndex = 15
        Me.SyterenFacturasButton.Name = "SyterenFacturasButton"
        ToolTipTitleItem9.Text = "Facturas"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Consulta de Facturas"
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Presione F1 para obtener ayuda."
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.SyterenFacturasButton.SuperTip = SuperToolTip5
        'ButtonBa
        Me.ButtonBa.Caption = "Tickets Pendientes"
        Me.ButtonBa.Id = 120
        Me.ButtonBa.ImageOptions.LargeImageIndex = 30
        Me.ButtonBa.Name = "SyterenTicketsButton"
        ToolTipTitleItem11.Text = "Tickets Pendientes"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Tickets Pendientes"
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Presione F1 para obtener ayuda."
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.ButtonBa.SuperTip = SuperToolTip6
        'SyterenDocumentosButton
        Me.SyterenDocumentosButton.Caption = "Documentos"
        Me.SyterenDocumentosButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.SyterenDocumentosButton.Id = 21
        Me.SyterenDocumentosButton.ImageOptions.LargeImageIndex = 17
        Me.SyterenDocumentosButton.Name = "SyterenDocumentosButton"
        ToolTipTitleItem13.Text = "Documentos"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Consulta de Documentos"
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "Presione F1 para obtener ayuda."
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.SyterenDocumentosButton.SuperTip = SuperToolTip7
        'SyterenCartasButton
        Me.SyterenCartasButton.Caption = "Cartas"
        Me.SyterenCartasButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.SyterenCartasButton.Id = 22
        Me.SyterenCartasButton.ImageOptions.LargeImageIndex = 11
        Me.SyterenCartasButton.Name = "SyterenCartasButton"
        ToolTipTitleItem15.Text = "SyterenCartasButton"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Consulta Cartas Enviadas"
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "Presione F1 para obtener ayuda."
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.SyterenCartasButton.SuperTip = SuperToolTip8
        'SyterenReportesButton
        Me.SyterenReportesButton.Caption = "SyterenReportesButton"
        Me.SyterenReportesButton.Id = 38
        Me.SyterenReportesButton.ImageOptions.LargeImageIndex = 20
        Me.SyterenReportesButton.Name = "SyterenReportesButton"
        ToolTipTitleItem17.Text = "SyterenReportesButton"
        ToolTipItem9.LeftIndent = 6
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "Presione F1 para obtener ayuda."
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.SyterenReportesButton.SuperTip = SuperToolTip9
        Me.SyterenReportesButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        'ButtonFa
        Me.ButtonFa.Caption = "A pagar"
        Me.ButtonFa.Id = 135
        Me.ButtonFa.Name = "SyterenRegulationButton"
        'ExportarComprobantesButton
        Me.ExportarComprobantesButton.Caption = "Exportar facturas"
        Me.ExportarComprobantesButton.Id = 43
        Me.ExportarComprobantesButton.ImageOptions.LargeImageIndex = 22
        Me.ExportarComprobantesButton.Name = "ExportarComprobantesButton"
        ToolTipTitleItem19.Text = "Exportar comprobantes"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Exporta las facturas Syteren a las empresas contables"
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "Presione F1 para obtener ayuda."
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.ExportarComprobantesButton.SuperTip = SuperToolTip10
        'ImportarDocumentosButton
        Me.ImportarDocumentosButton.Caption = "Documentos de Viaje"
        Me.ImportarDocumentosButton.Id = 45
        Me.ImportarDocumentosButton.ImageOptions.LargeImageIndex = 11
        Me.ImportarDocumentosButton.Name = "ImportarDocumentosButton"
        ToolTipTitleItem21.Text = "Documentos de Viaje"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Importar Facturas y Tickets"
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "Presione F1 para obtener ayuda."
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.ImportarDocumentosButton.SuperTip = SuperToolTip11
        'ControlAduanalButton
        Me.ControlAduanalButton.Caption = "Reporte Control FTLZ"
        Me.ControlAduanalButton.Id = 46
        Me.ControlAduanalButton.ImageOptions.LargeImageIndex = 22
        Me.ControlAduanalButton.Name = "ControlAduanalButton"
        ToolTipTitleItem23.Text = "Reporte de Control FTLZ"
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = "Consolidado de facturas y tickets no procesados."
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = "Presione F1 para obtener ayuda."
        SuperToolTip12.Items.Add(ToolTipTitleItem23)
        SuperToolTip12.Items.Add(ToolTipItem12)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem12)
        SuperToolTip12.Items.Add(ToolTipTitleItem24)
        Me.ControlAduanalButton.SuperTip = SuperToolTip12
        'NotasCreditoPendientesButton
        Me.NotasCreditoPendientesButton.Caption = "Notas de Crédito Pendientes"
        Me.NotasCreditoPendientesButton.Description = ""
        Me.NotasCreditoPendientesButton.Id = 52
        Me.NotasCreditoPendientesButton.ImageOptions.ImageIndex = 2
        Me.NotasCreditoPendientesButton.ImageOptions.LargeImageIndex = 25
        Me.NotasCreditoPendientesButton.Name = "NotasCreditoPendientesButton"
        ToolTipTitleItem25.Text = "Notas de Crédito Pendientes"
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = "Muestra las Notas de Crédito Pendientes de Entregar"
        ToolTipTitleItem26.LeftIndent = 6
        ToolTipTitleItem26.Text = "Presione F1 para obtener ayuda."
        SuperToolTip13.Items.Add(ToolTipTitleItem25)
        SuperToolTip13.Items.Add(ToolTipItem13)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem13)
        SuperToolTip13.Items.Add(ToolTipTitleItem26)
        Me.NotasCreditoPendientesButton.SuperTip = SuperToolTip13
        'ComplementariosSyterenButton
        Me.ComplementariosSyterenButton.Caption = "Complementarios Syteren"
        Me.ComplementariosSyterenButton.Id = 62
        Me.ComplementariosSyterenButton.ImageOptions.LargeImageIndex = 27
        Me.ComplementariosSyterenButton.Name = "ComplementariosSyterenButton"
        ToolTipTitleItem27.Text = "Complementarios Syteren."
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = "Actualiza información de  los boletos para todas las empresas contables."
        ToolTipTitleItem28.LeftIndent = 6
        ToolTipTitleItem28.Text = "Presione F1 para obtener ayuda."
        SuperToolTip14.Items.Add(ToolTipTitleItem27)
        SuperToolTip14.Items.Add(ToolTipItem14)
        SuperToolTip14.Items.Add(ToolTipSeparatorItem14)
        SuperToolTip14.Items.Add(ToolTipTitleItem28)
        Me.ComplementariosSyterenButton.SuperTip = SuperToolTip14
        'ConfiguracionPOSButton
        Me.ConfiguracionPOSButton.Caption = "Configuración POS"
        Me.ConfiguracionPOSButton.Id = 68
        Me.ConfiguracionPOSButton.ImageOptions.LargeImageIndex = 32
        Me.ConfiguracionPOSButton.Name = "ConfiguracionPOSButton"
        ToolTipTitleItem29.Text = "Configuración POS"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Actualiza la configuración para el movimiento de POS"
        ToolTipTitleItem30.LeftIndent = 6
        ToolTipTitleItem30.Text = "Presione F1 para obtener ayuda."
        SuperToolTip15.Items.Add(ToolTipTitleItem29)
        SuperToolTip15.Items.Add(ToolTipItem15)
        SuperToolTip15.Items.Add(ToolTipSeparatorItem15)
        SuperToolTip15.Items.Add(ToolTipTitleItem30)
        Me.ConfiguracionPOSButton.SuperTip = SuperToolTip15
        'ButtonW
        Me.ButtonW.Caption = "Procesar POS"
        Me.ButtonW.Id = 72
        Me.ButtonW.ImageOptions.LargeImageIndex = 27
        Me.ButtonW.Name = "ProcesarPOSButton"
        ToolTipTitleItem31.Text = "Procesar POS"
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = "Genera movimientos en Contabilidad"
        ToolTipTitleItem32.LeftIndent = 6
        ToolTipTitleItem32.Text = "Presione F1 para obtener ayuda."
        SuperToolTip16.Items.Add(ToolTipTitleItem31)
        SuperToolTip16.Items.Add(ToolTipItem16)
        SuperToolTip16.Items.Add(ToolTipSeparatorItem16)
        SuperToolTip16.Items.Add(ToolTipTitleItem32)
        Me.ButtonW.SuperTip = SuperToolTip16
        'ButtonZ
        Me.ButtonZ.Caption = "Procesar Pólizas"
        Me.ButtonZ.Id = 109
        Me.ButtonZ.ImageOptions.LargeImageIndex = 16
        Me.ButtonZ.Name = "ProcesarPolizasButton"
        ToolTipTitleItem33.Text = "Procesar Pólizas"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Elabora las facturas tipo Póliza para los eventos finalizados"
        ToolTipTitleItem34.LeftIndent = 6
        ToolTipTitleItem34.Text = "Presione F1 para obtener ayuda."
        SuperToolTip17.Items.Add(ToolTipTitleItem33)
        SuperToolTip17.Items.Add(ToolTipItem17)
        SuperToolTip17.Items.Add(ToolTipSeparatorItem17)
        SuperToolTip17.Items.Add(ToolTipTitleItem34)
        Me.ButtonZ.SuperTip = SuperToolTip17
        'ButtonKa
        Me.ButtonKa.Caption = "Cancelar Comprobante"
        Me.ButtonKa.Id = 146
        Me.ButtonKa.Name = "CancelarDocumentoButton"
        'CategoriasCatalogosButton
        Me.CategoriasCatalogosButton.Caption = "Productos y servicios"
        Me.CategoriasCatalogosButton.Id = 148
        Me.CategoriasCatalogosButton.Name = "CategoriasCatalogosButton"
        'ButtonOa
        Me.ButtonOa.Caption = "Reporte Colegiaturas"
        Me.ButtonOa.Id = 150
        Me.ButtonOa.Name = "ReporteColegiaturasButton"
        'NominaButton
        Me.NominaButton.Caption = "Nomina"
        Me.NominaButton.Id = 158
        Me.NominaButton.Name = "BarSubItem9"
        'XmlsButton
        Me.XmlsButton.Caption = "XML's"
        Me.XmlsButton.Id = 159
        Me.XmlsButton.Name = "BarSubItem10"
        'ReportesButton
        Me.ReportesButton.Caption = "Reportes"
        Me.ReportesButton.Id = 173
        Me.ReportesButton.Name = "BarSubItem11"
        'SubItemC
        Me.SubItemC.Caption = "Reportes"
        Me.SubItemC.Id = 132
        Me.SubItemC.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarSubItem13, ""),
            New DevExpress.XtraBars.LinkPersistInfo(Me.SubItemF),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem10, "")})
        Me.SubItemC.Name = "BarSubItem12"
        'BarSubItem13
        Me.BarSubItem13.Caption = "Administrar"
        Me.BarSubItem13.Id = 37
        Me.BarSubItem13.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CatalogosButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.InformacionButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem36, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem48, "")})
        Me.BarSubItem13.Name = "BarSubItem13"
        'CatalogosButton
        Me.CatalogosButton.Caption = "Catálogos"
        Me.CatalogosButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.CatalogosButton.Id = 11
        Me.CatalogosButton.ImageOptions.LargeImageIndex = 6
        Me.CatalogosButton.Name = "BarSubItem14"
        ToolTipTitleItem35.Text = "Catálogos"
        ToolTipItem18.LeftIndent = 6
        ToolTipItem18.Text = "Clientes, Proveedores"
        ToolTipTitleItem36.LeftIndent = 6
        ToolTipTitleItem36.Text = "Presione F1 para obtener ayuda."
        SuperToolTip18.Items.Add(ToolTipTitleItem35)
        SuperToolTip18.Items.Add(ToolTipItem18)
        SuperToolTip18.Items.Add(ToolTipSeparatorItem18)
        SuperToolTip18.Items.Add(ToolTipTitleItem36)
        Me.CatalogosButton.SuperTip = SuperToolTip18
        'InformacionButton
        Me.InformacionButton.Caption = "Información"
        Me.InformacionButton.CategoryGuid = New System.Guid("24485cfa-dc48-4ba6-99c9-f572ddf0e1b4")
        Me.InformacionButton.Id = 12
        Me.InformacionButton.ImageOptions.LargeImageIndex = 7
        Me.InformacionButton.Name = "BarSubItem15"
        ToolTipTitleItem37.Text = "Información"
        ToolTipItem19.LeftIndent = 6
        ToolTipItem19.Text = "Expedientes, Clientes, Proveedores, cobros y pagos"
        ToolTipTitleItem38.LeftIndent = 6
        ToolTipTitleItem38.Text = "Presione F1 para obtener ayuda."
        SuperToolTip19.Items.Add(ToolTipTitleItem37)
        SuperToolTip19.Items.Add(ToolTipItem19)
        SuperToolTip19.Items.Add(ToolTipSeparatorItem19)
        SuperToolTip19.Items.Add(ToolTipTitleItem38)
        Me.InformacionButton.SuperTip = SuperToolTip19
        'BarButtonItem36
        Me.BarButtonItem36.Caption = ""
        Me.BarButtonItem36.Id = 36
        Me.BarButtonItem36.ImageOptions.LargeImageIndex = 16
        Me.BarButtonItem36.Name = "BarButtonItem36"
        ToolTipTitleItem39.Text = ""
        ToolTipItem20.LeftIndent = 6
        ToolTipItem20.Text = ""
        ToolTipTitleItem40.LeftIndent = 6
        ToolTipTitleItem40.Text = "Presione F1 para obtener ayuda."
        SuperToolTip20.Items.Add(ToolTipTitleItem39)
        SuperToolTip20.Items.Add(ToolTipItem20)
        SuperToolTip20.Items.Add(ToolTipSeparatorItem20)
        SuperToolTip20.Items.Add(ToolTipTitleItem40)
        Me.BarButtonItem36.SuperTip = SuperToolTip20
        'BarButtonItem48
        Me.BarButtonItem48.Caption = ""
        Me.BarButtonItem48.Description = ""
        Me.BarButtonItem48.Id = 48
        Me.BarButtonItem48.ImageOptions.LargeImageIndex = 6
        Me.BarButtonItem48.Name = "BarButtonItem48"
        ToolTipTitleItem41.Text = ""
        ToolTipItem21.LeftIndent = 6
        ToolTipItem21.Text = ""
        ToolTipTitleItem42.LeftIndent = 6
        ToolTipTitleItem42.Text = "Presione F1 para obtener ayuda."
        SuperToolTip21.Items.Add(ToolTipTitleItem41)
        SuperToolTip21.Items.Add(ToolTipItem21)
        SuperToolTip21.Items.Add(ToolTipSeparatorItem21)
        SuperToolTip21.Items.Add(ToolTipTitleItem42)
        Me.BarButtonItem48.SuperTip = SuperToolTip21
        'SubItemF
        Me.SubItemF.Caption = ""
        Me.SubItemF.Id = 137
        Me.SubItemF.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(Me.SubItemG),
            New DevExpress.XtraBars.LinkPersistInfo(Me.SubItemH)})
        Me.SubItemF.Name = "SubItemF"
        'SubItemG
        Me.SubItemG.Caption = ""
        Me.SubItemG.Id = 138
        Me.SubItemG.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem5, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem6, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.PackagesButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ConfiguracionMinutarioButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ProcesarMinutarioButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ProcesarServiciosButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonU, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonX, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonUa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BonificacionesMaestrosButton, "")})
        Me.SubItemG.Name = "SubItemG"
        'BarButtonItem5
        Me.BarButtonItem5.Caption = ""
        Me.BarButtonItem5.CategoryGuid = New System.Guid("b7a44f9c-8d92-4e41-93e3-5bc64ed04ce3")
        Me.BarButtonItem5.Id = 5
        Me.BarButtonItem5.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem5.Name = "BarButtonItem5"
        ToolTipTitleItem43.Text = ""
        ToolTipItem22.LeftIndent = 6
        ToolTipItem22.Text = ""
        ToolTipTitleItem44.LeftIndent = 6
        ToolTipTitleItem44.Text = "Presione F1 para obtener ayuda."
        SuperToolTip22.Items.Add(ToolTipTitleItem43)
        SuperToolTip22.Items.Add(ToolTipItem22)
        SuperToolTip22.Items.Add(ToolTipSeparatorItem22)
        SuperToolTip22.Items.Add(ToolTipTitleItem44)
        Me.BarButtonItem5.SuperTip = SuperToolTip22
        'BarButtonItem6
        Me.BarButtonItem6.Caption = ""
        Me.BarButtonItem6.CategoryGuid = New System.Guid("b7a44f9c-8d92-4e41-93e3-5bc64ed04ce3")
        Me.BarButtonItem6.Id = 6
        Me.BarButtonItem6.ImageOptions.LargeImageIndex = 1
        Me.BarButtonItem6.Name = "BarButtonItem6"
        ToolTipTitleItem45.Text = ""
        ToolTipItem23.LeftIndent = 6
        ToolTipItem23.Text = ""
        ToolTipTitleItem46.LeftIndent = 6
        ToolTipTitleItem46.Text = "Presione F1 para obtener ayuda."
        SuperToolTip23.Items.Add(ToolTipTitleItem45)
        SuperToolTip23.Items.Add(ToolTipItem23)
        SuperToolTip23.Items.Add(ToolTipSeparatorItem23)
        SuperToolTip23.Items.Add(ToolTipTitleItem46)
        Me.BarButtonItem6.SuperTip = SuperToolTip23
        'PackagesButton
        Me.PackagesButton.Caption = "Packages"
        Me.PackagesButton.Id = 57
        Me.PackagesButton.ImageOptions.LargeImageIndex = 2
        Me.PackagesButton.Name = "PackagesButton"
        ToolTipTitleItem47.Text = "Packages"
        ToolTipItem24.LeftIndent = 6
        ToolTipItem24.Text = "Maestro de Packages."
        ToolTipTitleItem48.LeftIndent = 6
        ToolTipTitleItem48.Text = "Presione F1 para obtener ayuda."
        SuperToolTip24.Items.Add(ToolTipTitleItem47)
        SuperToolTip24.Items.Add(ToolTipItem24)
        SuperToolTip24.Items.Add(ToolTipSeparatorItem24)
        SuperToolTip24.Items.Add(ToolTipTitleItem48)
        Me.PackagesButton.SuperTip = SuperToolTip24
        'ConfiguracionMinutarioButton
        Me.ConfiguracionMinutarioButton.Caption = "Configuración Minutario"
        Me.ConfiguracionMinutarioButton.Id = 63
        Me.ConfiguracionMinutarioButton.ImageOptions.LargeImageIndex = 28
        Me.ConfiguracionMinutarioButton.Name = "ConfiguracionMinutarioButton"
        ToolTipTitleItem49.Text = "Configuración Minutario"
        ToolTipItem25.LeftIndent = 6
        ToolTipItem25.Text = "Configuración Minutario."
        ToolTipTitleItem50.LeftIndent = 6
        ToolTipTitleItem50.Text = "Presione F1 para obtener ayuda."
        SuperToolTip25.Items.Add(ToolTipTitleItem49)
        SuperToolTip25.Items.Add(ToolTipItem25)
        SuperToolTip25.Items.Add(ToolTipSeparatorItem25)
        SuperToolTip25.Items.Add(ToolTipTitleItem50)
        Me.ConfiguracionMinutarioButton.SuperTip = SuperToolTip25
        'ProcesarMinutarioButton
        Me.ProcesarMinutarioButton.Caption = "Procesar Minutario"
        Me.ProcesarMinutarioButton.Id = 64
        Me.ProcesarMinutarioButton.ImageOptions.LargeImageIndex = 1
        Me.ProcesarMinutarioButton.Name = "ProcesarMinutarioButton"
        ToolTipTitleItem51.Text = "Procesar Minutario"
        ToolTipItem26.LeftIndent = 6
        ToolTipItem26.Text = "Procesa Minutario."
        ToolTipTitleItem52.LeftIndent = 6
        ToolTipTitleItem52.Text = "Presione F1 para obtener ayuda."
        SuperToolTip26.Items.Add(ToolTipTitleItem51)
        SuperToolTip26.Items.Add(ToolTipItem26)
        SuperToolTip26.Items.Add(ToolTipSeparatorItem26)
        SuperToolTip26.Items.Add(ToolTipTitleItem52)
        Me.ProcesarMinutarioButton.SuperTip = SuperToolTip26
        'ProcesarServiciosButton
        Me.ProcesarServiciosButton.Caption = "Procesar Servicios"
        Me.ProcesarServiciosButton.Id = 65
        Me.ProcesarServiciosButton.ImageOptions.LargeImageIndex = 29
        Me.ProcesarServiciosButton.Name = "ProcesarServiciosButton"
        ToolTipTitleItem53.Text = "Procesar Servicios"
        ToolTipItem27.LeftIndent = 6
        ToolTipItem27.Text = "Procesar Servicios"
        ToolTipTitleItem54.LeftIndent = 6
        ToolTipTitleItem54.Text = "Presione F1 para obtener ayuda."
        SuperToolTip27.Items.Add(ToolTipTitleItem53)
        SuperToolTip27.Items.Add(ToolTipItem27)
        SuperToolTip27.Items.Add(ToolTipSeparatorItem27)
        SuperToolTip27.Items.Add(ToolTipTitleItem54)
        Me.ProcesarServiciosButton.SuperTip = SuperToolTip27
        'ButtonU
        Me.ButtonU.Caption = "Procesar Egresos"
        Me.ButtonU.Id = 70
        Me.ButtonU.ImageOptions.LargeImageIndex = 1
        Me.ButtonU.Name = "ProcesarEgresosButton"
        ToolTipTitleItem55.Text = "Procesar Egresos"
        ToolTipItem28.LeftIndent = 6
        ToolTipItem28.Text = "Procesar Egresos"
        ToolTipTitleItem56.LeftIndent = 6
        ToolTipTitleItem56.Text = "Presione F1 para obtener ayuda."
        SuperToolTip28.Items.Add(ToolTipTitleItem55)
        SuperToolTip28.Items.Add(ToolTipItem28)
        SuperToolTip28.Items.Add(ToolTipSeparatorItem28)
        SuperToolTip28.Items.Add(ToolTipTitleItem56)
        Me.ButtonU.SuperTip = SuperToolTip28
        'ButtonX
        Me.ButtonX.Caption = "Cuadre de Servicios"
        Me.ButtonX.Id = 73
        Me.ButtonX.ImageOptions.LargeImageIndex = 14
        Me.ButtonX.Name = "CuadreServiciosButton"
        ToolTipTitleItem57.Text = "Cuadre de Servicios"
        ToolTipItem29.LeftIndent = 6
        ToolTipItem29.Text = "Cuadre de Servicios"
        ToolTipTitleItem58.LeftIndent = 6
        ToolTipTitleItem58.Text = "Presione F1 para obtener ayuda."
        SuperToolTip29.Items.Add(ToolTipTitleItem57)
        SuperToolTip29.Items.Add(ToolTipItem29)
        SuperToolTip29.Items.Add(ToolTipSeparatorItem29)
        SuperToolTip29.Items.Add(ToolTipTitleItem58)
        Me.ButtonX.SuperTip = SuperToolTip29
        'ButtonUa
        Me.ButtonUa.Caption = "Bonificaciones"
        Me.ButtonUa.Id = 156
        Me.ButtonUa.Name = "BonifacacionesButton"
        'BonificacionesMaestrosButton
        Me.BonificacionesMaestrosButton.Caption = "Maestros"
        Me.BonificacionesMaestrosButton.Id = 183
        Me.BonificacionesMaestrosButton.Name = "BonificacionesMaestrosButton"
        'SubItemH
        Me.SubItemH.Caption = "Pólizas"
        Me.SubItemH.Id = 139
        Me.SubItemH.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem8, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem9, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonV, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonCa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonQa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem181, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ImportItem, "")})
        Me.SubItemH.Name = "PolizasButton"
        'BarButtonItem8
        Me.BarButtonItem8.Caption = ""
        Me.BarButtonItem8.CategoryGuid = New System.Guid("b7a44f9c-8d92-4e41-93e3-5bc64ed04ce3")
        Me.BarButtonItem8.Id = 8
        Me.BarButtonItem8.ImageOptions.LargeImageIndex = 3
        Me.BarButtonItem8.Name = "BarButtonItem8"
        ToolTipTitleItem59.Text = ""
        ToolTipItem30.LeftIndent = 6
        ToolTipItem30.Text = ""
        ToolTipTitleItem60.LeftIndent = 6
        ToolTipTitleItem60.Text = "Presione F1 para obtener ayuda."
        SuperToolTip30.Items.Add(ToolTipTitleItem59)
        SuperToolTip30.Items.Add(ToolTipItem30)
        SuperToolTip30.Items.Add(ToolTipSeparatorItem30)
        SuperToolTip30.Items.Add(ToolTipTitleItem60)
        Me.BarButtonItem8.SuperTip = SuperToolTip30
        'BarButtonItem9
        Me.BarButtonItem9.Caption = ""
        Me.BarButtonItem9.CategoryGuid = New System.Guid("b7a44f9c-8d92-4e41-93e3-5bc64ed04ce3")
        Me.BarButtonItem9.Id = 9
        Me.BarButtonItem9.ImageOptions.LargeImageIndex = 4
        Me.BarButtonItem9.Name = "BarButtonItem9"
        ToolTipTitleItem61.Text = ""
        ToolTipItem31.LeftIndent = 6
        ToolTipItem31.Text = ""
        ToolTipTitleItem62.LeftIndent = 6
        ToolTipTitleItem62.Text = "Presione F1 para obtener ayuda."
        SuperToolTip31.Items.Add(ToolTipTitleItem61)
        SuperToolTip31.Items.Add(ToolTipItem31)
        SuperToolTip31.Items.Add(ToolTipSeparatorItem31)
        SuperToolTip31.Items.Add(ToolTipTitleItem62)
        Me.BarButtonItem9.SuperTip = SuperToolTip31
        'ButtonV
        Me.ButtonV.Caption = ""
        Me.ButtonV.Id = 71
        Me.ButtonV.ImageOptions.LargeImageIndex = 3
        Me.ButtonV.Name = "ButtonV"
        ToolTipTitleItem63.Text = ""
        ToolTipItem32.LeftIndent = 6
        ToolTipItem32.Text = ""
        ToolTipTitleItem64.LeftIndent = 6
        ToolTipTitleItem64.Text = "Presione F1 para obtener ayuda."
        SuperToolTip32.Items.Add(ToolTipTitleItem63)
        SuperToolTip32.Items.Add(ToolTipItem32)
        SuperToolTip32.Items.Add(ToolTipSeparatorItem32)
        SuperToolTip32.Items.Add(ToolTipTitleItem64)
        Me.ButtonV.SuperTip = SuperToolTip32
        'ButtonCa
        Me.ButtonCa.Caption = ""
        Me.ButtonCa.Id = 122
        Me.ButtonCa.ImageOptions.LargeImageIndex = 33
        Me.ButtonCa.Name = "ButtonCa"
        ToolTipTitleItem65.Text = ""
        ToolTipItem33.LeftIndent = 6
        ToolTipItem33.Text = ""
        ToolTipTitleItem66.LeftIndent = 6
        ToolTipTitleItem66.Text = "Presione F1 para obtener ayuda."
        SuperToolTip33.Items.Add(ToolTipTitleItem65)
        SuperToolTip33.Items.Add(ToolTipItem33)
        SuperToolTip33.Items.Add(ToolTipSeparatorItem33)
        SuperToolTip33.Items.Add(ToolTipTitleItem66)
        Me.ButtonCa.SuperTip = SuperToolTip33
        'ButtonQa
        Me.ButtonQa.Caption = ""
        Me.ButtonQa.Id = 152
        Me.ButtonQa.Name = "ButtonQa"
        'BarButtonItem153
        Me.BarButtonItem153.Caption = ""
        Me.BarButtonItem153.Id = 153
        Me.BarButtonItem153.Name = "BarButtonItem153"
        'ButtonSa
        Me.ButtonSa.Caption = ""
        Me.ButtonSa.Id = 154
        Me.ButtonSa.Name = "ButtonSa"
        'BarButtonItem160
        Me.BarButtonItem160.Caption = ""
        Me.BarButtonItem160.Id = 160
        Me.BarButtonItem160.Name = "BarButtonItem160"
        'BarButtonItem161
        Me.BarButtonItem161.Caption = ""
        Me.BarButtonItem161.Id = 161
        Me.BarButtonItem161.Name = "BarButtonItem161"
        'BarButtonItem181
        Me.BarButtonItem181.Caption = ""
        Me.BarButtonItem181.Id = 181
        Me.BarButtonItem181.Name = "BarButtonItem181"
        'ImportItem
        Me.ImportItem.Caption = ""
        Me.ImportItem.Id = 219
        Me.ImportItem.Name = "ImportItem"
        ToolTipTitleItem67.Text = ""
        ToolTipItem34.LeftIndent = 6
        ToolTipItem34.Text = ""
        ToolTipTitleItem68.LeftIndent = 6
        ToolTipTitleItem68.Text = "Presione F1 para obtener ayuda."
        SuperToolTip34.Items.Add(ToolTipTitleItem67)
        SuperToolTip34.Items.Add(ToolTipItem34)
        SuperToolTip34.Items.Add(ToolTipTitleItem68)
        Me.ImportItem.SuperTip = SuperToolTip34
        'SubItemI
        Me.SubItemI.Caption = ""
        Me.SubItemI.Id = 140
        Me.SubItemI.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem41, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem47, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonVa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem147, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem149, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ExportItem, "")})
        Me.SubItemI.Name = "SubItemI"
        'BarButtonItem41
        Me.BarButtonItem41.Caption = ""
        Me.BarButtonItem41.Id = 41
        Me.BarButtonItem41.ImageOptions.LargeImageIndex = 21
        Me.BarButtonItem41.Name = "BarButtonItem41"
        ToolTipTitleItem69.Text = ""
        ToolTipItem35.LeftIndent = 6
        ToolTipItem35.Text = ""
        ToolTipTitleItem70.LeftIndent = 6
        ToolTipTitleItem70.Text = "Presione F1 para obtener ayuda."
        SuperToolTip35.Items.Add(ToolTipTitleItem69)
        SuperToolTip35.Items.Add(ToolTipItem35)
        SuperToolTip35.Items.Add(ToolTipSeparatorItem35)
        SuperToolTip35.Items.Add(ToolTipTitleItem70)
        Me.BarButtonItem41.SuperTip = SuperToolTip35
        'BarButtonItem47
        Me.BarButtonItem47.Caption = ""
        Me.BarButtonItem47.Id = 47
        Me.BarButtonItem47.ImageOptions.LargeImageIndex = 21
        Me.BarButtonItem47.Name = "BarButtonItem47"
        ToolTipTitleItem71.Text = ""
        ToolTipItem36.LeftIndent = 6
        ToolTipItem36.Text = ""
        ToolTipTitleItem72.LeftIndent = 6
        ToolTipTitleItem72.Text = "Presione F1 para obtener ayuda."
        SuperToolTip36.Items.Add(ToolTipTitleItem71)
        SuperToolTip36.Items.Add(ToolTipItem36)
        SuperToolTip36.Items.Add(ToolTipSeparatorItem36)
        SuperToolTip36.Items.Add(ToolTipTitleItem72)
        Me.BarButtonItem47.SuperTip = SuperToolTip36
        'ButtonVa
        Me.ButtonVa.Caption = ""
        Me.ButtonVa.Id = 157
        Me.ButtonVa.Name = "ButtonVa"
        'BarButtonItem147
        Me.BarButtonItem147.Caption = ""
        Me.BarButtonItem147.Id = 147
        Me.BarButtonItem147.Name = "BarButtonItem147"
        'BarButtonItem149
        Me.BarButtonItem149.Caption = ""
        Me.BarButtonItem149.Id = 149
        Me.BarButtonItem149.Name = "BarButtonItem149"
        'ExportItem
        Me.ExportItem.Caption = ""
        Me.ExportItem.Id = 217
        Me.ExportItem.Name = "ExportItem"
        'BarButtonItem10
        Me.BarButtonItem10.Caption = ""
        Me.BarButtonItem10.CategoryGuid = New System.Guid("b7a44f9c-8d92-4e41-93e3-5bc64ed04ce3")
        Me.BarButtonItem10.Id = 10
        Me.BarButtonItem10.ImageOptions.LargeImageIndex = 5
        Me.BarButtonItem10.Name = "BarButtonItem10"
        ToolTipTitleItem73.Text = ""
        ToolTipItem37.LeftIndent = 6
        ToolTipItem37.Text = ""
        ToolTipTitleItem74.LeftIndent = 6
        ToolTipTitleItem74.Text = "Presione F1 para obtener ayuda."
        SuperToolTip37.Items.Add(ToolTipTitleItem73)
        SuperToolTip37.Items.Add(ToolTipItem37)
        SuperToolTip37.Items.Add(ToolTipSeparatorItem37)
        SuperToolTip37.Items.Add(ToolTipTitleItem74)
        Me.BarButtonItem10.SuperTip = SuperToolTip37
        'BarSubItem133
        Me.BarSubItem133.Caption = "Boletos"
        Me.BarSubItem133.Id = 133
        Me.BarSubItem133.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem35, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem40, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonGa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ArticulosButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.AccessMovimientosButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ImportacionMovimientosDefinidoButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ImportacionMovimientosNoDefinidoButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.WBSButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonY, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem39, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem42, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonHa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonIa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonJa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem151, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem162, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem165, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem166, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem167, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem179, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem180, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem155, ""),
            New DevExpress.XtraBars.LinkPersistInfo(Me.SubItemK)})
        Me.BarSubItem133.Name = "BarSubItem133"
        'BarButtonItem35
        Me.BarButtonItem35.Caption = ""
        Me.BarButtonItem35.Id = 35
        Me.BarButtonItem35.ImageOptions.LargeImageIndex = 19
        Me.BarButtonItem35.Name = "BarButtonItem35"
        ToolTipTitleItem75.Text = ""
        ToolTipItem38.LeftIndent = 6
        ToolTipItem38.Text = ""
        ToolTipTitleItem76.LeftIndent = 6
        ToolTipTitleItem76.Text = "Presione F1 para obtener ayuda."
        SuperToolTip38.Items.Add(ToolTipTitleItem75)
        SuperToolTip38.Items.Add(ToolTipItem38)
        SuperToolTip38.Items.Add(ToolTipSeparatorItem38)
        SuperToolTip38.Items.Add(ToolTipTitleItem76)
        Me.BarButtonItem35.SuperTip = SuperToolTip38
        'BarButtonItem40
        Me.BarButtonItem40.Caption = ""
        Me.BarButtonItem40.Id = 40
        Me.BarButtonItem40.ImageOptions.LargeImageIndex = 7
        Me.BarButtonItem40.Name = "BarButtonItem40"
        ToolTipTitleItem77.Text = ""
        ToolTipItem39.LeftIndent = 6
        ToolTipItem39.Text = ""
        ToolTipTitleItem78.LeftIndent = 6
        ToolTipTitleItem78.Text = "Presione F1 para obtener ayuda."
        SuperToolTip39.Items.Add(ToolTipTitleItem77)
        SuperToolTip39.Items.Add(ToolTipItem39)
        SuperToolTip39.Items.Add(ToolTipSeparatorItem39)
        SuperToolTip39.Items.Add(ToolTipTitleItem78)
        Me.BarButtonItem40.SuperTip = SuperToolTip39
        'ButtonGa
        Me.ButtonGa.Caption = "Aerolineas"
        Me.ButtonGa.Id = 141
        Me.ButtonGa.ImageOptions.LargeImageIndex = 33
        Me.ButtonGa.Name = "AerolineasButton"
        ToolTipTitleItem79.Text = "Aerolineas"
        ToolTipItem40.LeftIndent = 6
        ToolTipItem40.Text = "Maestro de Aerolineas"
        ToolTipTitleItem80.LeftIndent = 6
        ToolTipTitleItem80.Text = "Presione F1 para obtener ayuda."
        SuperToolTip40.Items.Add(ToolTipTitleItem79)
        SuperToolTip40.Items.Add(ToolTipItem40)
        SuperToolTip40.Items.Add(ToolTipSeparatorItem40)
        SuperToolTip40.Items.Add(ToolTipTitleItem80)
        Me.ButtonGa.SuperTip = SuperToolTip40
        'ArticulosButton
        Me.ArticulosButton.Caption = "Articulos"
        Me.ArticulosButton.Id = 44
        Me.ArticulosButton.ImageOptions.LargeImageIndex = 23
        Me.ArticulosButton.Name = "ArticulosButton"
        ToolTipTitleItem81.Text = "Articulos"
        ToolTipItem41.LeftIndent = 6
        ToolTipItem41.Text = "Maestro de Articulos."
        ToolTipTitleItem82.LeftIndent = 6
        ToolTipTitleItem82.Text = "Presione F1 para obtener ayuda."
        SuperToolTip41.Items.Add(ToolTipTitleItem81)
        SuperToolTip41.Items.Add(ToolTipItem41)
        SuperToolTip41.Items.Add(ToolTipSeparatorItem41)
        SuperToolTip41.Items.Add(ToolTipTitleItem82)
        Me.ArticulosButton.SuperTip = SuperToolTip41
        'AccessMovimientosButton
        Me.AccessMovimientosButton.Caption = "Movimientos"
        Me.AccessMovimientosButton.Id = 49
        Me.AccessMovimientosButton.ImageOptions.LargeImageIndex = 24
        Me.AccessMovimientosButton.Name = "AccessMovimientosButton"
        ToolTipTitleItem83.Text = "Movimientos"
        ToolTipItem42.LeftIndent = 6
        ToolTipItem42.Text = "Movimientos."
        ToolTipTitleItem84.LeftIndent = 6
        ToolTipTitleItem84.Text = "Presione F1 para obtener ayuda."
        SuperToolTip42.Items.Add(ToolTipTitleItem83)
        SuperToolTip42.Items.Add(ToolTipItem42)
        SuperToolTip42.Items.Add(ToolTipSeparatorItem42)
        SuperToolTip42.Items.Add(ToolTipTitleItem84)
        Me.AccessMovimientosButton.SuperTip = SuperToolTip42
        Me.AccessMovimientosButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        'ImportacionMovimientosDefinidoButton
        Me.ImportacionMovimientosDefinidoButton.Caption = "Importación Mov. Definido"
        Me.ImportacionMovimientosDefinidoButton.Id = 54
        Me.ImportacionMovimientosDefinidoButton.ImageOptions.LargeImageIndex = 27
        Me.ImportacionMovimientosDefinidoButton.Name = "ImportacionMovimientosDefinidoButton"
        ToolTipTitleItem85.Text = "Importación de movimientos definidos"
        ToolTipItem43.LeftIndent = 6
        ToolTipItem43.Text = "Importación de movimientos definidos"
        ToolTipTitleItem86.LeftIndent = 6
        ToolTipTitleItem86.Text = "Presione F1 para obtener ayuda."
        SuperToolTip43.Items.Add(ToolTipTitleItem85)
        SuperToolTip43.Items.Add(ToolTipItem43)
        SuperToolTip43.Items.Add(ToolTipSeparatorItem43)
        SuperToolTip43.Items.Add(ToolTipTitleItem86)
        Me.ImportacionMovimientosDefinidoButton.SuperTip = SuperToolTip43
        'ImportacionMovimientosNoDefinidoButton
        Me.ImportacionMovimientosNoDefinidoButton.Caption = "Importación Mov. NO Definido"
        Me.ImportacionMovimientosNoDefinidoButton.Id = 55
        Me.ImportacionMovimientosNoDefinidoButton.ImageOptions.LargeImageIndex = 26
        Me.ImportacionMovimientosNoDefinidoButton.Name = "ImportacionMovimientosNoDefinidoButton"
        ToolTipTitleItem87.Text = "Importación de movimientos no definidos"
        ToolTipItem44.LeftIndent = 6
        ToolTipItem44.Text = "Importación de movimientos no definidos"
        ToolTipTitleItem88.LeftIndent = 6
        ToolTipTitleItem88.Text = "Presione F1 para obtener ayuda."
        SuperToolTip44.Items.Add(ToolTipTitleItem87)
        SuperToolTip44.Items.Add(ToolTipItem44)
        SuperToolTip44.Items.Add(ToolTipSeparatorItem44)
        SuperToolTip44.Items.Add(ToolTipTitleItem88)
        Me.ImportacionMovimientosNoDefinidoButton.SuperTip = SuperToolTip44
        'WBSButton
        Me.WBSButton.Caption = "WBS"
        Me.WBSButton.Id = 67
        Me.WBSButton.ImageOptions.LargeImageIndex = 31
        Me.WBSButton.Name = "WBSButton"
        ToolTipTitleItem89.Text = "WBS"
        ToolTipItem45.LeftIndent = 6
        ToolTipItem45.Text = "Maestro de WBS."
        ToolTipTitleItem90.LeftIndent = 6
        ToolTipTitleItem90.Text = "Presione F1 para obtener ayuda."
        SuperToolTip45.Items.Add(ToolTipTitleItem89)
        SuperToolTip45.Items.Add(ToolTipItem45)
        SuperToolTip45.Items.Add(ToolTipSeparatorItem45)
        SuperToolTip45.Items.Add(ToolTipTitleItem90)
        Me.WBSButton.SuperTip = SuperToolTip45
        'ButtonY
        Me.ButtonY.Caption = ""
        Me.ButtonY.Id = 222
        Me.ButtonY.ImageOptions.LargeImageIndex = 22
        Me.ButtonY.Name = "ButtonY"
        ToolTipTitleItem91.Text = ""
        ToolTipItem46.LeftIndent = 6
        ToolTipItem46.Text = ""
        ToolTipTitleItem92.LeftIndent = 6
        ToolTipTitleItem92.Text = "Presione F1 para obtener ayuda."
        SuperToolTip46.Items.Add(ToolTipTitleItem91)
        SuperToolTip46.Items.Add(ToolTipItem46)
        SuperToolTip46.Items.Add(ToolTipSeparatorItem46)
        SuperToolTip46.Items.Add(ToolTipTitleItem92)
        Me.ButtonY.SuperTip = SuperToolTip46
        'BarButtonItem39
        Me.BarButtonItem39.Caption = ""
        Me.BarButtonItem39.Id = 39
        Me.BarButtonItem39.ImageOptions.LargeImageIndex = 3
        Me.BarButtonItem39.Name = "BarButtonItem39"
        ToolTipTitleItem93.Text = ""
        ToolTipItem47.LeftIndent = 6
        ToolTipItem47.Text = ""
        ToolTipTitleItem94.LeftIndent = 6
        ToolTipTitleItem94.Text = "Presione F1 para obtener ayuda."
        SuperToolTip47.Items.Add(ToolTipTitleItem93)
        SuperToolTip47.Items.Add(ToolTipItem47)
        SuperToolTip47.Items.Add(ToolTipSeparatorItem47)
        SuperToolTip47.Items.Add(ToolTipTitleItem94)
        Me.BarButtonItem39.SuperTip = SuperToolTip47
        'BarButtonItem42
        Me.BarButtonItem42.Caption = ""
        Me.BarButtonItem42.Id = 42
        Me.BarButtonItem42.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem42.Name = "BarButtonItem42"
        ToolTipTitleItem95.Text = ""
        ToolTipItem48.LeftIndent = 6
        ToolTipItem48.Text = ""
        ToolTipTitleItem96.LeftIndent = 6
        ToolTipTitleItem96.Text = "Presione F1 para obtener ayuda."
        SuperToolTip48.Items.Add(ToolTipTitleItem95)
        SuperToolTip48.Items.Add(ToolTipItem48)
        SuperToolTip48.Items.Add(ToolTipSeparatorItem48)
        SuperToolTip48.Items.Add(ToolTipTitleItem96)
        Me.BarButtonItem42.SuperTip = SuperToolTip48
        'ButtonHa
        Me.ButtonHa.Caption = ""
        Me.ButtonHa.Id = 143
        Me.ButtonHa.Name = "ButtonHa"
        'ButtonIa
        Me.ButtonIa.Caption = ""
        Me.ButtonIa.Id = 144
        Me.ButtonIa.Name = "ButtonIa"
        'ButtonJa
        Me.ButtonJa.Caption = ""
        Me.ButtonJa.Id = 145
        Me.ButtonJa.Name = "ButtonJa"
        'BarButtonItem151
        Me.BarButtonItem151.Caption = ""
        Me.BarButtonItem151.Id = 151
        Me.BarButtonItem151.Name = "BarButtonItem151"
        'BarButtonItem162
        Me.BarButtonItem162.Caption = ""
        Me.BarButtonItem162.Id = 162
        Me.BarButtonItem162.Name = "BarButtonItem162"
        'BarButtonItem165
        Me.BarButtonItem165.Caption = ""
        Me.BarButtonItem165.Id = 165
        Me.BarButtonItem165.Name = "BarButtonItem165"
        'BarButtonItem166
        Me.BarButtonItem166.Caption = ""
        Me.BarButtonItem166.Id = 166
        Me.BarButtonItem166.Name = "BarButtonItem166"
        'BarButtonItem167
        Me.BarButtonItem167.Caption = ""
        Me.BarButtonItem167.Id = 167
        Me.BarButtonItem167.Name = "BarButtonItem167"
        'BarButtonItem179
        Me.BarButtonItem179.Caption = ""
        Me.BarButtonItem179.Id = 179
        Me.BarButtonItem179.Name = "BarButtonItem179"
        'BarButtonItem180
        Me.BarButtonItem180.Caption = ""
        Me.BarButtonItem180.Id = 180
        Me.BarButtonItem180.Name = "BarButtonItem180"
        'BarButtonItem182
        Me.BarButtonItem182.Caption = ""
        Me.BarButtonItem182.Id = 182
        Me.BarButtonItem182.Name = "BarButtonItem182"
        'BarButtonItem155
        Me.BarButtonItem155.Caption = ""
        Me.BarButtonItem155.Id = 155
        Me.BarButtonItem155.Name = "BarButtonItem155"
        'SubItemK
        Me.SubItemK.Caption = ""
        Me.SubItemK.Id = 142
        Me.SubItemK.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ExportarFacturasButton, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem66, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonT, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ButtonDa, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.NewOperationItem, "")})
        Me.SubItemK.Name = "SubItemK"
        'ExportarFacturasButton
        Me.ExportarFacturasButton.Caption = "Actualizar Boletos"
        Me.ExportarFacturasButton.Description = ""
        Me.ExportarFacturasButton.Id = 58
        Me.ExportarFacturasButton.ImageOptions.LargeImageIndex = 20
        Me.ExportarFacturasButton.Name = "ExportarFacturasButton"
        ToolTipTitleItem97.Text = "Actualizar Boletos."
        ToolTipItem49.LeftIndent = 6
        ToolTipItem49.Text = "Exportar facturas Syteren."
        ToolTipTitleItem98.LeftIndent = 6
        ToolTipTitleItem98.Text = "Presione F1 para obtener ayuda."
        SuperToolTip49.Items.Add(ToolTipTitleItem97)
        SuperToolTip49.Items.Add(ToolTipItem49)
        SuperToolTip49.Items.Add(ToolTipSeparatorItem49)
        SuperToolTip49.Items.Add(ToolTipTitleItem98)
        Me.ExportarFacturasButton.SuperTip = SuperToolTip49
        'BarButtonItem66
        Me.BarButtonItem66.Caption = ""
        Me.BarButtonItem66.Id = 66
        Me.BarButtonItem66.ImageOptions.LargeImageIndex = 30
        Me.BarButtonItem66.Name = "BarButtonItem66"
        ToolTipTitleItem99.Text = ""
        ToolTipItem50.LeftIndent = 6
        ToolTipItem50.Text = ""
        ToolTipTitleItem100.LeftIndent = 6
        ToolTipTitleItem100.Text = "Presione F1 para obtener ayuda."
        SuperToolTip50.Items.Add(ToolTipTitleItem99)
        SuperToolTip50.Items.Add(ToolTipItem50)
        SuperToolTip50.Items.Add(ToolTipSeparatorItem50)
        SuperToolTip50.Items.Add(ToolTipTitleItem100)
        Me.BarButtonItem66.SuperTip = SuperToolTip50
        'ButtonT
        Me.ButtonT.Caption = ""
        Me.ButtonT.Id = 69
        Me.ButtonT.ImageOptions.LargeImageIndex = 11
        Me.ButtonT.Name = "ButtonT"
        ToolTipTitleItem101.Text = ""
        ToolTipItem51.LeftIndent = 6
        ToolTipItem51.Text = ""
        ToolTipTitleItem102.LeftIndent = 6
        ToolTipTitleItem102.Text = "Presione F1 para obtener ayuda."
        SuperToolTip51.Items.Add(ToolTipTitleItem101)
        SuperToolTip51.Items.Add(ToolTipItem51)
        SuperToolTip51.Items.Add(ToolTipSeparatorItem51)
        SuperToolTip51.Items.Add(ToolTipTitleItem102)
        Me.ButtonT.SuperTip = SuperToolTip51
        'ButtonDa
        Me.ButtonDa.Caption = ""
        Me.ButtonDa.Id = 129
        Me.ButtonDa.ImageOptions.LargeImageIndex = 34
        Me.ButtonDa.Name = "ButtonDa"
        ToolTipTitleItem103.Text = ""
        ToolTipItem52.LeftIndent = 6
        ToolTipItem52.Text = ""
        ToolTipTitleItem104.LeftIndent = 6
        ToolTipTitleItem104.Text = "Presione F1 para obtener ayuda."
        SuperToolTip52.Items.Add(ToolTipTitleItem103)
        SuperToolTip52.Items.Add(ToolTipItem52)
        SuperToolTip52.Items.Add(ToolTipSeparatorItem52)
        SuperToolTip52.Items.Add(ToolTipTitleItem104)
        Me.ButtonDa.SuperTip = SuperToolTip52
        'NewOperationItem
        Me.NewOperationItem.Caption = ""
        Me.NewOperationItem.Id = 212
        Me.NewOperationItem.ImageOptions.LargeImageIndex = 35
        Me.NewOperationItem.Name = "NewOperationItem"
        ToolTipTitleItem105.Text = ""
        ToolTipItem53.LeftIndent = 6
        ToolTipItem53.Text = ""
        ToolTipTitleItem106.LeftIndent = 6
        ToolTipTitleItem106.Text = "Presione F1 para obtener ayuda."
        SuperToolTip53.Items.Add(ToolTipTitleItem105)
        SuperToolTip53.Items.Add(ToolTipItem53)
        SuperToolTip53.Items.Add(ToolTipSeparatorItem53)
        SuperToolTip53.Items.Add(ToolTipTitleItem106)
        Me.NewOperationItem.SuperTip = SuperToolTip53
        'BarSubItem134
        Me.BarSubItem134.Caption = "Catálogos"
        Me.BarSubItem134.Id = 134
        Me.BarSubItem134.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(Me.ReportsMenu2),
            New DevExpress.XtraBars.LinkPersistInfo(Me.ConfigMenu2),
            New DevExpress.XtraBars.LinkPersistInfo(Me.UsersMenu),
            New DevExpress.XtraBars.LinkPersistInfo(Me.SessionMenu2),
            New DevExpress.XtraBars.LinkPersistInfo(Me.ExportMenu2),
            New DevExpress.XtraBars.LinkPersistInfo(Me.ImportMenu2),
            New DevExpress.XtraBars.LinkPersistInfo(Me.SupportMenu),
            New DevExpress.XtraBars.LinkPersistInfo(Me.AdminMenu2)})
        Me.BarSubItem134.Name = "BarSubItem134"
        'ReportsMenu2
        Me.ReportsMenu2.Caption = ""
        Me.ReportsMenu2.Id = 202
        Me.ReportsMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem163, "")})
        Me.ReportsMenu2.Name = "ReportsMenu2"
        'BarButtonItem163
        Me.BarButtonItem163.Caption = ""
        Me.BarButtonItem163.Id = 163
        Me.BarButtonItem163.Name = "BarButtonItem163"
        'ConfigMenu2
        Me.ConfigMenu2.Caption = ""
        Me.ConfigMenu2.Id = 203
        Me.ConfigMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem164, "")})
        Me.ConfigMenu2.Name = "ConfigMenu2"
        'BarButtonItem164
        Me.BarButtonItem164.Caption = ""
        Me.BarButtonItem164.Id = 164
        Me.BarButtonItem164.Name = "BarButtonItem164"
        'UsersMenu
        Me.UsersMenu.Caption = ""
        Me.UsersMenu.Id = 204
        Me.UsersMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem168, "")})
        Me.UsersMenu.Name = "UsersMenu"
        'BarButtonItem168
        Me.BarButtonItem168.Caption = ""
        Me.BarButtonItem168.Id = 168
        Me.BarButtonItem168.Name = "BarButtonItem168"
        'SessionMenu2
        Me.SessionMenu2.Caption = ""
        Me.SessionMenu2.Id = 205
        Me.SessionMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem169, "")})
        Me.SessionMenu2.Name = "SessionMenu2"
        'BarButtonItem169
        Me.BarButtonItem169.Caption = ""
        Me.BarButtonItem169.Id = 169
        Me.BarButtonItem169.Name = "BarButtonItem169"
        'ExportMenu2
        Me.ExportMenu2.Caption = ""
        Me.ExportMenu2.Id = 206
        Me.ExportMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem170, "")})
        Me.ExportMenu2.Name = "ExportMenu2"
        'BarButtonItem170
        Me.BarButtonItem170.Caption = ""
        Me.BarButtonItem170.Id = 170
        Me.BarButtonItem170.Name = "BarButtonItem170"
        'ImportMenu2
        Me.ImportMenu2.Caption = ""
        Me.ImportMenu2.Id = 207
        Me.ImportMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem171, "")})
        Me.ImportMenu2.Name = "ImportMenu2"
        'BarButtonItem171
        Me.BarButtonItem171.Caption = ""
        Me.BarButtonItem171.Id = 171
        Me.BarButtonItem171.Name = "BarButtonItem171"
        'SupportMenu
        Me.SupportMenu.Caption = ""
        Me.SupportMenu.Id = 208
        Me.SupportMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem172, "")})
        Me.SupportMenu.Name = "SupportMenu"
        'BarButtonItem172
        Me.BarButtonItem172.Caption = ""
        Me.BarButtonItem172.Id = 172
        Me.BarButtonItem172.Name = "BarButtonItem172"
        'HelpMenu2
        Me.HelpMenu2.Caption = ""
        Me.HelpMenu2.Id = 209
        Me.HelpMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem174, "")})
        Me.HelpMenu2.Name = "HelpMenu2"
        'BarButtonItem174
        Me.BarButtonItem174.Caption = ""
        Me.BarButtonItem174.Id = 174
        Me.BarButtonItem174.Name = "BarButtonItem174"
        'AdminMenu2
        Me.AdminMenu2.Caption = ""
        Me.AdminMenu2.Id = 210
        Me.AdminMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem176, ""),
            New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem177, "")})
        Me.AdminMenu2.Name = "AdminMenu2"
        'BarButtonItem175
        Me.BarButtonItem175.Caption = ""
        Me.BarButtonItem175.Id = 175
        Me.BarButtonItem175.Name = "BarButtonItem175"
        'BarButtonItem176
        Me.BarButtonItem176.Caption = ""
        Me.BarButtonItem176.Id = 176
        Me.BarButtonItem176.Name = "BarButtonItem176"
        'BarButtonItem177
        Me.BarButtonItem177.Caption = ""
        Me.BarButtonItem177.Id = 177
        Me.BarButtonItem177.Name = "BarButtonItem177"
        'ShortcutsMenu2
        Me.ShortcutsMenu2.Caption = ""
        Me.ShortcutsMenu2.Id = 211
        Me.ShortcutsMenu2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem178, "")})
        Me.ShortcutsMenu2.Name = "ShortcutsMenu2"
        'BarButtonItem178
        Me.BarButtonItem178.Caption = ""
        Me.BarButtonItem178.Id = 178
        Me.BarButtonItem178.Name = "BarButtonItem178"
        'Image16x16_Data
        Me.Image16x16_Data.ImageSize = New System.Drawing.Size(12, 12)
        Me.Image16x16_Data.ImageStream = CType(resources.GetObject("Image16x16_Data.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.Image16x16_Data.Images.SetKeyName(0, "")
        Me.Image16x16_Data.Images.SetKeyName(1, "")
        Me.Image16x16_Data.Images.SetKeyName(2, "")
        Me.Image16x16_Data.Images.SetKeyName(3, "")
        'BarButtonItem7
        Me.BarButtonItem7.Caption = ""
        Me.BarButtonItem7.CategoryGuid = New System.Guid("b7a44f9c-8d92-4e41-93e3-5bc64ed04ce3")
        Me.BarButtonItem7.Enabled = False
        Me.BarButtonItem7.Id = 7
        Me.BarButtonItem7.ImageOptions.LargeImageIndex = 2
        Me.BarButtonItem7.Name = "BarButtonItem7"
        Me.BarButtonItem7.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        'BarButtonItem23
        Me.BarButtonItem23.Caption = ""
        Me.BarButtonItem23.Id = 23
        Me.BarButtonItem23.ImageOptions.LargeImageIndex = 18
        Me.BarButtonItem23.Name = "BarButtonItem23"
        'BarButtonItem24
        Me.BarButtonItem24.Caption = ""
        Me.BarButtonItem24.Id = 24
        Me.BarButtonItem24.ImageOptions.LargeImageIndex = 18
        Me.BarButtonItem24.Name = "BarButtonItem24"
        'BarButtonItem25
        Me.BarButtonItem25.Caption = ""
        Me.BarButtonItem25.Id = 25
        Me.BarButtonItem25.ImageOptions.LargeImageIndex = 18
        Me.BarButtonItem25.Name = "BarButtonItem25"
        'BarStaticItem1
        Me.BarStaticItem1.Caption = ""
        Me.BarStaticItem1.CategoryGuid = New System.Guid("e7be6362-c262-4a79-9a7b-5e6fa10bc675")
        Me.BarStaticItem1.Id = 29
        Me.BarStaticItem1.Name = "BarStaticItem1"
        'BarStaticItem2
        Me.BarStaticItem2.Caption = ""
        Me.BarStaticItem2.CategoryGuid = New System.Guid("e7be6362-c262-4a79-9a7b-5e6fa10bc675")
        Me.BarStaticItem2.Id = 30
        Me.BarStaticItem2.Name = "BarStaticItem2"
        'BarStaticItem3
        Me.BarStaticItem3.Caption = ""
        Me.BarStaticItem3.Description = ""
        Me.BarStaticItem3.Id = 33
        Me.BarStaticItem3.ImageOptions.ImageIndex = 0
        Me.BarStaticItem3.ItemAppearance.Normal.Options.UseBorderColor = True
        Me.BarStaticItem3.Name = "BarStaticItem3"
        'BarStaticItem4
        Me.BarStaticItem4.Caption = ""
        Me.BarStaticItem4.Id = 34
        Me.BarStaticItem4.ImageOptions.ImageIndex = 1
        Me.BarStaticItem4.Name = "BarStaticItem4"
        'BarButtonItem56
        Me.BarButtonItem56.Caption = ""
        Me.BarButtonItem56.Id = 56
        Me.BarButtonItem56.ImageOptions.LargeImageIndex = 20
        Me.BarButtonItem56.Name = "BarButtonItem56"
        ToolTipTitleItem107.Text = ""
        ToolTipItem54.LeftIndent = 6
        ToolTipItem54.Text = ""
        ToolTipTitleItem108.LeftIndent = 6
        ToolTipTitleItem108.Text = "Presione F1 para obtener ayuda."
        SuperToolTip54.Items.Add(ToolTipTitleItem107)
        SuperToolTip54.Items.Add(ToolTipItem54)
        SuperToolTip54.Items.Add(ToolTipSeparatorItem54)
        SuperToolTip54.Items.Add(ToolTipTitleItem108)
        Me.BarButtonItem56.SuperTip = SuperToolTip54
        'ButtonEa
        Me.ButtonEa.Caption = ""
        Me.ButtonEa.Id = 130
        Me.ButtonEa.ImageOptions.LargeImageIndex = 1
        Me.ButtonEa.Name = "ButtonEa"
        Me.ButtonEa.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        'SubItemJ
        Me.SubItemJ.Caption = ""
        Me.SubItemJ.Id = 136
        Me.SubItemJ.Name = "SubItemJ"
        'BarSubItem184
        Me.BarSubItem184.Caption = "Catálogos"
        Me.BarSubItem184.Id = 184
        Me.BarSubItem184.ImageOptions.LargeImageIndex = 6
        Me.BarSubItem184.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem185),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem186),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem187),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem188),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem189),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem190),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem191),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem192),
            New DevExpress.XtraBars.LinkPersistInfo(Me.ViewMenu),
            New DevExpress.XtraBars.LinkPersistInfo(Me.ToolsMenu)})
        Me.BarSubItem184.Name = "BarSubItem184"
        'BarSubItem185
        Me.BarSubItem185.Caption = ""
        Me.BarSubItem185.Id = 185
        Me.BarSubItem185.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem163)})
        Me.BarSubItem185.Name = "BarSubItem185"
        'BarSubItem186
        Me.BarSubItem186.Caption = ""
        Me.BarSubItem186.Id = 186
        Me.BarSubItem186.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem164)})
        Me.BarSubItem186.Name = "BarSubItem186"
        'BarSubItem187
        Me.BarSubItem187.Caption = ""
        Me.BarSubItem187.Id = 187
        Me.BarSubItem187.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem168)})
        Me.BarSubItem187.Name = "BarSubItem187"
        'BarSubItem188
        Me.BarSubItem188.Caption = ""
        Me.BarSubItem188.Id = 188
        Me.BarSubItem188.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem169)})
        Me.BarSubItem188.Name = "BarSubItem188"
        'BarSubItem189
        Me.BarSubItem189.Caption = ""
        Me.BarSubItem189.Id = 189
        Me.BarSubItem189.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem170)})
        Me.BarSubItem189.Name = "BarSubItem189"
        'BarSubItem190
        Me.BarSubItem190.Caption = ""
        Me.BarSubItem190.Id = 190
        Me.BarSubItem190.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem171)})
        Me.BarSubItem190.Name = "BarSubItem190"
        'BarSubItem191
        Me.BarSubItem191.Caption = ""
        Me.BarSubItem191.Id = 191
        Me.BarSubItem191.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem172)})
        Me.BarSubItem191.Name = "BarSubItem191"
        'BarSubItem192
        Me.BarSubItem192.Caption = ""
        Me.BarSubItem192.Id = 192
        Me.BarSubItem192.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem174)})
        Me.BarSubItem192.Name = "BarSubItem192"
        'ViewMenu
        Me.ViewMenu.Caption = ""
        Me.ViewMenu.Id = 193
        Me.ViewMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem175),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem176),
            New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem177)})
        Me.ViewMenu.Name = "ViewMenu"
        'ToolsMenu
        Me.ToolsMenu.Caption = ""
        Me.ToolsMenu.Id = 194
        Me.ToolsMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem178)})
        Me.ToolsMenu.Name = "ToolsMenu"
        'WindowMenu
        Me.WindowMenu.Caption = ""
        Me.WindowMenu.Id = 195
        Me.WindowMenu.Name = ""
        'OpenItem
        Me.OpenItem.Caption = ""
        Me.OpenItem.Id = 213
        Me.OpenItem.Name = "OpenItem"
        'SaveItem
        Me.SaveItem.Caption = ""
        Me.SaveItem.Id = 214
        Me.SaveItem.Name = ""
        'PrintItem
        Me.PrintItem.Caption = ""
        Me.PrintItem.Id = 215
        Me.PrintItem.Name = ""
        'SearchItem
        Me.SearchItem.Caption = ""
        Me.SearchItem.Id = 216
        Me.SearchItem.Name = "SearchItem"
        Me.SearchItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        'ReportItem
        Me.ReportItem.Caption = ""
        Me.ReportItem.Id = 218
        Me.ReportItem.ImageOptions.LargeImageIndex = 36
        Me.ReportItem.Name = "ReportItem"
        Me.ReportItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        'ConfigItem
        Me.ConfigItem.Caption = ""
        Me.ConfigItem.Id = 220
        Me.ConfigItem.ImageOptions.LargeImageIndex = 37
        Me.ConfigItem.Name = "ConfigItem"
        Me.ConfigItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        'ExitItem
        Me.ExitItem.Caption = ""
        Me.ExitItem.Id = 221
        Me.ExitItem.Name = "ExitItem"
        'Image32x32_Data
        Me.Image32x32_Data.ImageSize = New System.Drawing.Size(32, 32)
        Me.Image32x32_Data.ImageStream = CType(resources.GetObject("Image32x32_Data.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.Image32x32_Data.Images.SetKeyName(0, "")
        Me.Image32x32_Data.Images.SetKeyName(1, "")
        Me.Image32x32_Data.Images.SetKeyName(2, "")
        Me.Image32x32_Data.Images.SetKeyName(3, "")
        Me.Image32x32_Data.Images.SetKeyName(4, "")
        Me.Image32x32_Data.Images.SetKeyName(5, "")
        Me.Image32x32_Data.Images.SetKeyName(6, "")
        Me.Image32x32_Data.Images.SetKeyName(7, "")
        Me.Image32x32_Data.Images.SetKeyName(8, "")
        Me.Image32x32_Data.Images.SetKeyName(9, "")
        Me.Image32x32_Data.Images.SetKeyName(10, "")
        Me.Image32x32_Data.Images.SetKeyName(11, "")
        Me.Image32x32_Data.Images.SetKeyName(12, "")
        Me.Image32x32_Data.Images.SetKeyName(13, "")
        Me.Image32x32_Data.Images.SetKeyName(14, "")
        Me.Image32x32_Data.Images.SetKeyName(15, "")
        Me.Image32x32_Data.Images.SetKeyName(16, "")
        Me.Image32x32_Data.Images.SetKeyName(17, "")
        Me.Image32x32_Data.Images.SetKeyName(18, "")
        Me.Image32x32_Data.Images.SetKeyName(19, "")
        Me.Image32x32_Data.Images.SetKeyName(20, "")
        Me.Image32x32_Data.Images.SetKeyName(21, "")
        Me.Image32x32_Data.Images.SetKeyName(22, "")
        Me.Image32x32_Data.Images.SetKeyName(23, "")
        Me.Image32x32_Data.Images.SetKeyName(24, "")
        Me.Image32x32_Data.Images.SetKeyName(25, "")
        Me.Image32x32_Data.Images.SetKeyName(26, "")
        Me.Image32x32_Data.Images.SetKeyName(27, "")
        Me.Image32x32_Data.Images.SetKeyName(28, "")
        Me.Image32x32_Data.Images.SetKeyName(29, "")
        Me.Image32x32_Data.Images.SetKeyName(30, "")
        Me.Image32x32_Data.Images.SetKeyName(31, "")
        Me.Image32x32_Data.Images.SetKeyName(32, "")
        Me.Image32x32_Data.Images.SetKeyName(33, "")
        Me.Image32x32_Data.Images.SetKeyName(34, "")
        Me.Image32x32_Data.Images.SetKeyName(35, "")
        Me.Image32x32_Data.Images.SetKeyName(36, "")
        Me.Image32x32_Data.Images.SetKeyName(37, "")
        'RibbonPage1
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "RibbonPage1"
        'RibbonPageGroup1
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SyterenCFDIButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SyterenVouchersButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SyterenExpedientesButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SyterenCobrosButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SyterenFacturasButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ButtonBa)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SyterenDocumentosButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SyterenCartasButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SyterenReportesButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem56)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ExportarComprobantesButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ImportarDocumentosButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ControlAduanalButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.NotasCreditoPendientesButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ComplementariosSyterenButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ConfiguracionPOSButton)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ButtonW)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ButtonZ)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ExitItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "RibbonPageGroup1"
        'RibbonPageGroup2
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem23)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = ""
        Me.RibbonPageGroup2.Visible = False
        'MenuPrincipalPage
        Me.MenuPrincipalPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3, Me.RibbonPageGroup4, Me.RibbonPageGroup5})
        Me.MenuPrincipalPage.Name = "MenuPrincipalPage"
        Me.MenuPrincipalPage.Text = "MenuPrincipalPage"
        'RibbonPageGroup3
        Me.RibbonPageGroup3.ItemLinks.Add(Me.CatalogosButton)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.InformacionButton)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem36)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "RibbonPageGroup3"
        'RibbonPageGroup4
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItem48)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = ""
        'RibbonPageGroup5
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem24)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = ""
        'RibbonPage2
        Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup6, Me.RibbonPageGroup7, Me.RibbonPageGroup8, Me.RibbonPageGroup9, Me.RibbonPageGroup10})
        Me.RibbonPage2.Name = "RibbonPage2"
        Me.RibbonPage2.Text = ""
        'RibbonPageGroup6
        Me.RibbonPageGroup6.ItemLinks.Add(Me.BarButtonItem5)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.BarButtonItem6)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.BarButtonItem7)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.PackagesButton)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.ConfiguracionMinutarioButton)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.ProcesarMinutarioButton)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.ProcesarServiciosButton)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.ButtonU)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.ButtonX)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.ConfigItem)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = ""
        'RibbonPageGroup7
        Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonItem8)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonItem9)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.ButtonV)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.ButtonCa)
        Me.RibbonPageGroup7.Name = "RibbonPageGroup7"
        Me.RibbonPageGroup7.Text = "Pólizas"
        'RibbonPageGroup8
        Me.RibbonPageGroup8.ItemLinks.Add(Me.BarButtonItem41)
        Me.RibbonPageGroup8.Name = "RibbonPageGroup8"
        Me.RibbonPageGroup8.Text = ""
        'RibbonPageGroup9
        Me.RibbonPageGroup9.ItemLinks.Add(Me.BarButtonItem10)
        Me.RibbonPageGroup9.Name = "RibbonPageGroup9"
        Me.RibbonPageGroup9.Text = ""
        'RibbonPageGroup10
        Me.RibbonPageGroup10.ItemLinks.Add(Me.BarButtonItem25)
        Me.RibbonPageGroup10.Name = "RibbonPageGroup10"
        Me.RibbonPageGroup10.Text = ""
        'AerolineasPage
        Me.AerolineasPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.BoletosPageGroup, Me.ConceptosExtrasPageGroup})
        Me.AerolineasPage.Name = "AerolineasPage"
        Me.AerolineasPage.Text = "AerolineasPage"
        'BoletosPageGroup
        Me.BoletosPageGroup.ItemLinks.Add(Me.BarButtonItem35)
        Me.BoletosPageGroup.ItemLinks.Add(Me.BarButtonItem40)
        Me.BoletosPageGroup.ItemLinks.Add(Me.ButtonGa)
        Me.BoletosPageGroup.ItemLinks.Add(Me.ArticulosButton)
        Me.BoletosPageGroup.ItemLinks.Add(Me.AccessMovimientosButton)
        Me.BoletosPageGroup.ItemLinks.Add(Me.ImportacionMovimientosDefinidoButton)
        Me.BoletosPageGroup.ItemLinks.Add(Me.ImportacionMovimientosNoDefinidoButton)
        Me.BoletosPageGroup.ItemLinks.Add(Me.WBSButton)
        Me.BoletosPageGroup.ItemLinks.Add(Me.ButtonY)
        Me.BoletosPageGroup.Name = "BoletosPageGroup"
        Me.BoletosPageGroup.Text = "Boletos"
        'ConceptosExtrasPageGroup
        Me.ConceptosExtrasPageGroup.ItemLinks.Add(Me.BarButtonItem39)
        Me.ConceptosExtrasPageGroup.ItemLinks.Add(Me.BarButtonItem42)
        Me.ConceptosExtrasPageGroup.Name = "ConceptosExtrasPageGroup"
        Me.ConceptosExtrasPageGroup.Text = "ConceptosExtrasPageGroup"
        'SyterenPage
        Me.SyterenPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.SyterenCxCPageGroup})
        Me.SyterenPage.Name = "SyterenPage"
        Me.SyterenPage.Text = "Pólizas"
        'SyterenCxCPageGroup
        Me.SyterenCxCPageGroup.ItemLinks.Add(Me.ExportarFacturasButton)
        Me.SyterenCxCPageGroup.ItemLinks.Add(Me.BarButtonItem66)
        Me.SyterenCxCPageGroup.ItemLinks.Add(Me.ButtonT)
        Me.SyterenCxCPageGroup.ItemLinks.Add(Me.ButtonDa)
        Me.SyterenCxCPageGroup.ItemLinks.Add(Me.NewOperationItem)
        Me.SyterenCxCPageGroup.ItemLinks.Add(Me.ReportItem)
        Me.SyterenCxCPageGroup.Name = "SyterenCxCPageGroup"
        Me.SyterenCxCPageGroup.Text = "Cuentas por Cobrar"
        'MainPage2
        Me.MainPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.CatalogosPageGroup})
        Me.MainPage2.Name = "MainPage2"
        Me.MainPage2.Text = "Catálogos"
        'CatalogosPageGroup
        Me.CatalogosPageGroup.ItemLinks.Add(Me.BarSubItem184)
        Me.CatalogosPageGroup.Name = "CatalogosPageGroup"
        Me.CatalogosPageGroup.Text = "Catálogos"
        'SecondPage
        Me.SecondPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.SecondPageGroup})
        Me.SecondPage.Name = "Polizas"
        Me.SecondPage.Text = "Polizas"
        Me.SecondPage.Visible = False
        'SecondPageGroup
        Me.SecondPageGroup.ItemLinks.Add(Me.SearchItem)
        Me.SecondPageGroup.Name = "PolizasGroup"
        Me.SecondPageGroup.Text = "PolizasGroup"
        'RibbonStatusBar1
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BarStaticItem1)
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BarStaticItem2)
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BarStaticItem3)
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BarStaticItem4)
        Me.RibbonStatusBar1.Location = New System.Drawing.Point(0, 505)
        Me.RibbonStatusBar1.Name = "RibbonStatusBar1"
        Me.RibbonStatusBar1.Ribbon = Me.MainRibbonControl
        Me.RibbonStatusBar1.Size = New System.Drawing.Size(1366, 31)
        'ButtonAa
        Me.ButtonAa.Caption = "Aerolineas"
        Me.ButtonAa.Id = 120
        Me.ButtonAa.ImageOptions.LargeImageIndex = 7
        Me.ButtonAa.Name = "CierreDiarioDialog"
        ToolTipTitleItem109.Text = "Cierre Diario"
        ToolTipItem55.LeftIndent = 6
        ToolTipItem55.Text = "Proceso de Cierre Diario del Sistema"
        ToolTipTitleItem110.LeftIndent = 6
        ToolTipTitleItem110.Text = "Presione F1 para obtener ayuda."
        SuperToolTip55.Items.Add(ToolTipTitleItem109)
        SuperToolTip55.Items.Add(ToolTipItem55)
        SuperToolTip55.Items.Add(ToolTipSeparatorItem55)
        SuperToolTip55.Items.Add(ToolTipTitleItem110)
        Me.ButtonAa.SuperTip = SuperToolTip55
        'MainRibbonForm
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1366, 536)
        Me.Controls.Add(Me.RibbonStatusBar1)
        Me.Controls.Add(Me.MainRibbonControl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "MainRibbonForm"
        Me.Ribbon = Me.MainRibbonControl
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.StatusBar = Me.RibbonStatusBar1
        Me.Text = "Sistema Evrera eFacturas"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.MainRibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonPopupMenuDatos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image16x16_Data, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image32x32_Data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MainRibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Friend WithEvents RibbonPopupMenuDatos As DevExpress.XtraBars.PopupMenu
    Friend WithEvents SyterenCFDIButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SyterenVouchersButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SyterenExpedientesButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SyterenCobrosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SyterenFacturasButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SyterenDocumentosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SyterenCartasButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SyterenReportesButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportarComprobantesButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportarDocumentosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ControlAduanalButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NotasCreditoPendientesButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ComplementariosSyterenButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ConfiguracionPOSButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CategoriasCatalogosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NominaButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents XmlsButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportesButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem13 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents CatalogosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents InformacionButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem36 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem48 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PackagesButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ConfiguracionMinutarioButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProcesarMinutarioButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProcesarServiciosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BonificacionesMaestrosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem8 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem153 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem160 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem161 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem181 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem41 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem47 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem147 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem149 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem10 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem133 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem35 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem40 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ArticulosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AccessMovimientosButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportacionMovimientosDefinidoButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportacionMovimientosNoDefinidoButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents WBSButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem39 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem42 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem151 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem162 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem165 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem166 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem167 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem179 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem180 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem182 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem155 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExportarFacturasButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem66 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem134 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem163 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem164 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem168 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem169 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem170 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem171 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem172 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem174 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem175 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem176 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem177 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem178 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Image16x16_Data As DevExpress.Utils.ImageCollection
    Friend WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem23 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem24 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem25 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarStaticItem2 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarStaticItem3 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarStaticItem4 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents BarButtonItem56 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem184 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem185 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem186 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem187 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem188 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem189 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem190 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem191 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem192 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents Image32x32_Data As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents MenuPrincipalPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup7 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup8 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup9 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup10 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents AerolineasPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents BoletosPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ConceptosExtrasPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SyterenPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents SyterenCxCPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents CatalogosPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonStatusBar1 As DevExpress.XtraBars.Ribbon.RibbonStatusBar
    Friend WithEvents lfDefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel

End Class
