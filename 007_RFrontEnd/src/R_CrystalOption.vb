' A user control that lets the user send a Crystal report either to the screen or to a printer,
' and captures the printer choices made in a standard print dialog. The two radio buttons write
' the chosen mode into a shared field. The Properties button copies the dialog's settings into
' private fields that callers read through the R_ properties. EndInit runs after the designer has
' set properties: it syncs the radio buttons with the stored mode, loads the default printer's
' settings and, at run time, swaps the captions for localized text.
Imports System.ComponentModel
Imports R_Common
Imports System.Drawing.Printing
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Enumerations

Public Class R_CrystalOption
    Implements ISupportInitialize

#Region "Member"
    ''' <summary>
    ''' Current output mode. The toggle handlers keep it in step with the radio buttons, and EndInit
    ''' pushes it back onto them.
    ''' </summary>
    Private _OutputOption As R_eCrystalOutputOption = R_eCrystalOutputOption.View
    ''' <summary>
    ''' Stays Nothing until EndInit or a confirmed Properties dialog fills it.
    ''' </summary>
    Private _cPrinterName As String
    ''' <summary>
    ''' Seeded into the print dialog before it is shown, then overwritten with whatever the dialog
    ''' returns.
    ''' </summary>
    Private _PrinterNumberCopies As Short = 1
    Private _PrinterCollate As Boolean = False
    Private _PrinterFromPage As Integer = 0
    Private _PrinterToPage As Integer = 0
    Private _PrinterRange As PrintRange
    ''' <summary>
    ''' Keeps the dialog's own PrinterSettings object, so R_PrinterSettings hands out the same
    ''' instance the dialog edited.
    ''' </summary>
    Private _PrintSettings As PrinterSettings

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Design-time captions. Outside design mode, EndInit replaces them with localized
        ' messages.
        R_RadGroupBox1.Text = "Output To"
        rrrbView.Text = "Screen"
        rrrbPrint.Text = "Printer"
        rrbProperties.Text = "Properties"
    End Sub
#End Region

#Region "Public Property"
    <Category("Sollania FrontEnd Library")> _
    <Description("Crystal Output Option")> _
    <DefaultValue(1)> _
    <Browsable(True)> _
    <Bindable(False)> _
    Public Property R_OutputOption() As R_eCrystalOutputOption
        Get
            Return _OutputOption
        End Get
        Set(ByVal value As R_eCrystalOutputOption)
            _OutputOption = value
        End Set
    End Property
    <Category("Sollania FrontEnd Library")> _
    <Description("Printer name that will be use to print")> _
    <Browsable(False)> _
    <Bindable(False)> _
    Public ReadOnly Property R_PrinterName As String
        Get
            Return _cPrinterName
        End Get
    End Property

    ''' <summary>
    ''' These Friend accessors expose the inner controls to other code in the same assembly without
    ''' making them public.
    ''' </summary>
    Friend ReadOnly Property _GroupboxCrystalOption As R_RadGroupBox
        Get
            Return R_RadGroupBox1
        End Get
    End Property
    Friend ReadOnly Property _RadioButtonScreen As R_RadRadioButton
        Get
            Return rrrbView
        End Get
    End Property
    Friend ReadOnly Property _RadioButtonPrinter As R_RadRadioButton
        Get
            Return rrrbPrint
        End Get
    End Property
    Friend ReadOnly Property _ButtonProperties As R_RadButton
        Get
            Return rrbProperties
        End Get
    End Property

    <Category("Sollania FrontEnd Library")> _
       <Description("Printer number of copies")> _
       <DefaultValue(1S)> _
       <Browsable(True)> _
    Public Property R_PrinterNumberCopies() As Short
        Get
            Return _PrinterNumberCopies
        End Get
        Set(ByVal value As Short)
            _PrinterNumberCopies = value
        End Set
    End Property
    <Category("Sollania FrontEnd Library")> _
       <Description("Printer collate")> _
       <Browsable(False)> _
       <Bindable(False)> _
    Friend ReadOnly Property R_PrinterCollate() As Boolean
        Get
            Return _PrinterCollate
        End Get
    End Property
    <Category("Sollania FrontEnd Library")> _
       <Description("Printer from page")> _
       <Browsable(False)> _
       <Bindable(False)> _
    Public ReadOnly Property R_PrinterFromPage() As Integer
        Get
            Return _PrinterFromPage
        End Get
    End Property
    <Category("Sollania FrontEnd Library")> _
       <Description("Printer to page")> _
       <Browsable(False)> _
       <Bindable(False)> _
    Public ReadOnly Property R_PrinterToPage() As Integer
        Get
            Return _PrinterToPage
        End Get
    End Property
    <Category("Sollania FrontEnd Library")> _
       <Description("Printer settings")> _
       <Browsable(False)> _
       <Bindable(False)> _
    Public ReadOnly Property R_PrinterSettings() As PrinterSettings
        Get
            Return _PrintSettings
        End Get
    End Property
#End Region

#Region "Event"
    Private Sub rrrbPrint_ToggleStateChanged(ByVal sender As Object, ByVal args As Telerik.WinControls.UI.StateChangedEventArgs) Handles rrrbPrint.ToggleStateChanged
        ' Only the switch to On writes the mode. The Off event raised on the other button of the
        ' pair changes nothing, so the button most recently turned on decides.
        If rrrbPrint.ToggleState = ToggleState.On Then
            _OutputOption = R_eCrystalOutputOption.Print
        End If
    End Sub
    Private Sub rrrbView_ToggleStateChanged(ByVal sender As Object, ByVal args As Telerik.WinControls.UI.StateChangedEventArgs) Handles rrrbView.ToggleStateChanged
        If rrrbView.ToggleState = ToggleState.On Then
            _OutputOption = R_eCrystalOutputOption.View
        End If
    End Sub
    Private Sub rrbProperties_Click(sender As Object, e As EventArgs) Handles rrbProperties.Click
        ' A new dialog is built on each click and seeded only with the copy count. Its other
        ' settings start from the dialog's defaults, not from the previous choice.
        Dim lcPrinter As PrintDialog = New PrintDialog

        lcPrinter.PrinterSettings.Copies = _PrinterNumberCopies
        ' Lets the user enter a page range, which is what fills FromPage and ToPage below.
        lcPrinter.AllowSomePages = True

        ' If the dialog is cancelled, every stored setting and the printer name box stay as they
        ' were.
        If lcPrinter.ShowDialog() = DialogResult.OK Then
            _cPrinterName = lcPrinter.PrinterSettings.PrinterName
            _PrinterNumberCopies = lcPrinter.PrinterSettings.Copies
            _PrinterCollate = lcPrinter.PrinterSettings.Collate
            _PrinterFromPage = lcPrinter.PrinterSettings.FromPage
            _PrinterToPage = lcPrinter.PrinterSettings.ToPage
            _PrinterRange = lcPrinter.PrinterSettings.PrintRange
            _PrintSettings = lcPrinter.PrinterSettings

            rrtbPrinterName.Text = _cPrinterName
        End If
    End Sub
#End Region

#Region "Methode"
    ''' <summary>
    ''' Nothing needs preparing before the designer assigns properties.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' Runs after the designer has assigned R_OutputOption, so the buttons show the configured
        ' mode. Turning a button On also fires its toggle handler, which writes the same value
        ' back.
        If _OutputOption = R_eCrystalOutputOption.View Then
            rrrbView.ToggleState = ToggleState.On
        ElseIf _OutputOption = R_eCrystalOutputOption.Print Then
            rrrbPrint.ToggleState = ToggleState.On
        End If

        ' A fresh dialog describes the system default printer. With the designer's copy count
        ' applied, these values stand until the user confirms the Properties dialog.
        Dim lcPrinter As PrintDialog = New PrintDialog

        lcPrinter.PrinterSettings.Copies = _PrinterNumberCopies
        _cPrinterName = lcPrinter.PrinterSettings.PrinterName
        _PrinterNumberCopies = lcPrinter.PrinterSettings.Copies
        _PrinterCollate = lcPrinter.PrinterSettings.Collate
        _PrinterFromPage = lcPrinter.PrinterSettings.FromPage
        _PrinterToPage = lcPrinter.PrinterSettings.ToPage
        _PrinterRange = lcPrinter.PrinterSettings.PrintRange
        _PrintSettings = lcPrinter.PrinterSettings

        rrtbPrinterName.Text = _cPrinterName

        'Re do their language
        If Not Me.DesignMode Then
            ' Localized captions are loaded only at run time, so the designer keeps the fixed
            ' English texts set in the constructor.
            R_RadGroupBox1.Text = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "OutputTo", Nothing, "R_FrontEnd_msgrsc")
            rrrbView.Text = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "Screen", Nothing, "R_FrontEnd_msgrsc")
            rrrbPrint.Text = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "Printer", Nothing, "R_FrontEnd_msgrsc")
            rrbProperties.Text = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "Properties", Nothing, "R_FrontEnd_msgrsc")
        End If
    End Sub
#End Region

End Class
