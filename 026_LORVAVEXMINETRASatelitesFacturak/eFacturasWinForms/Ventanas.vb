' Windows that the programs open and whose content stands nowhere in the repository: their
' callers and names show no data or action, so each opens as an empty invoicing window.

Public Class xFEC710010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC560010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEP110010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

''' <summary>Daily cash close, after its day is chosen.</summary>
Public Class xFEP140010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC1170010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFER140010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEV100010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC500011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC500213
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC500510
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC760010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC540112
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC1160010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    Public Property IsAutomatic As Boolean
End Class

Public Class HomeForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class UtilityForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class ExtraForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class SecondForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class ConfigForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class ImportDialog
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class ExportDialog
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class Form1
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

''' <summary>Report dialog (xFEC580010).</summary>
Public Class ReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

''' <summary>Invoices (OPC129): the month's issued invoices.</summary>
Public Class xFEC1000110
    Inherits InvoiceListForm
End Class

''' <summary>Payments' report: the month's payments.</summary>
Public Class xFEC1140010
    Inherits PaymentForm
End Class

''' <summary>Clients' payments: the month's payments.</summary>
Public Class xFEC540111
    Inherits PaymentForm
End Class

' Windows that ValidaNET opens (its codes 63, 63.12, 63.14, 82, 82.04).

Public Class xFEC630010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC630012
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC630014
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC820010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class xFEC820210
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Enum TypeSource
        ValidaNET
    End Enum

    Public Property SourceDataFrom As TypeSource
End Class
