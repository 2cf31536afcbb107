' Extends the Telerik docking DocumentWindow with settings the front end attaches to each open
' document: the hosted R_FormBase, a predefined-dock component, a program id, a document index,
' and flags for active, predefined, dock enabling, run-program window and closability. Every
' property only reads or writes its backing field, so none of them changes the window by itself;
' other code has to read them and act. The constructor fixes how the window's tab looks and what
' closing it does.
Imports System.ComponentModel
Imports Telerik.WinControls.UI.Docking

Public Class R_DocumentWindow
    Inherits DocumentWindow

    Private _IsActive As Boolean = False
    Private _IsPredifined As Boolean = False
    Private _Form As R_FormBase = Nothing
    Private _PredefinedDock As R_PredefinedDock = Nothing
    Private _lEnableDock As Boolean = True
    Private _ProgramId As String
    Private _DocumentIndex As Integer
    Private _IsRunProgDockWindow As Boolean = False
    ''' <summary>
    ''' Starts True, so a window counts as closable until R_CanClose is set to False.
    ''' </summary>
    Private _CanClose As Boolean = True

#Region "Public Properties"
    <Category("Sollania FrontEnd Library")>
    Public Property R_PredefinedDockComponent As R_PredefinedDock
        Get
            Return _PredefinedDock
        End Get
        Set(ByVal Value As R_PredefinedDock)
            _PredefinedDock = Value
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    Public Property R_Form As R_FormBase
        Get
            Return _Form
        End Get
        Set(ByVal Value_ As R_FormBase)
            _Form = Value_
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    Public Property R_IsPredefined As Boolean
        Get
            Return _IsPredifined
        End Get
        Set(ByVal Value_ As Boolean)
            _IsPredifined = Value_
        End Set
    End Property

    ''' <summary>
    ''' Friend, so only code in this assembly can mark the window active; it starts False.
    ''' </summary>
    Friend Property R_IsActive As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal Value As Boolean)
            _IsActive = Value
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableDock As Boolean
        Get
            Return _lEnableDock
        End Get
        Set(value As Boolean)
            _lEnableDock = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    Public Property R_ProgramId As String
        Get
            Return _ProgramId
        End Get
        Set(ByVal poValue As String)
            _ProgramId = poValue
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    Public Property R_DocumentIndex As Integer
        Get
            Return _DocumentIndex
        End Get
        Set(poValue As Integer)
            _DocumentIndex = poValue
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the designer's property grid and settable only inside this assembly; starts
    ''' False.
    ''' </summary>
    <Browsable(False)>
    Friend Property R_IsRunProgDockWindow As Boolean
        Get
            Return _IsRunProgDockWindow
        End Get
        Set(value As Boolean)
            _IsRunProgDockWindow = value
        End Set
    End Property
    Public Property R_CanClose As Boolean
        Get
            Return _CanClose
        End Get
        Set(value As Boolean)
            _CanClose = value
        End Set
    End Property

#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        ' No document-strip buttons are shown on this window's tab.
        Me.DocumentButtons = Telerik.WinControls.UI.Docking.DocumentStripButtons.None
        ' Closing also disposes the window, so a closed window cannot be shown again and its
        ' controls are released.
        Me.CloseAction = Telerik.WinControls.UI.Docking.DockWindowCloseAction.CloseAndDispose
    End Sub

#End Region

End Class
