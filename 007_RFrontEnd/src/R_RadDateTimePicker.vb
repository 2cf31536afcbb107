' Extends the date picker so it registers with a conductor, follows the app's global culture
' settings and can act as a year-month period picker. The conductor properties register the
' control with whichever of the two conductor kinds is set, and the constructor and BeginInit wire
' up the calendar and text box. The Initialized handler then applies period formatting and null
' text. The Enter, Click, Validating and LostFocus handlers shape typing: text is selected on
' entry, typed text is parsed on validation, and empty text is cleared to null rather than handed
' to the calendar's own focus-loss logic. Option Compare Text makes the string comparisons in this
' file case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports Telerik.WinControls.Data
Imports R_CommonFrontBackAPI

<ToolboxBitmap(GetType(RadDateTimePicker))>
Public Class R_RadDateTimePicker
    Inherits RadDateTimePicker
    Implements R_IEnableConductor

    ''' <summary>
    ''' Only one of _Conductor and _ConductorGrid is meant to be set; each property setter refuses a
    ''' non-null value while the other one is present.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid

    ''' <summary>
    ''' ADD and EDIT may only be switched while OTHER is false, and OTHER only while both are false;
    ''' HASDATA is independent of the other three.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False

    Private _HASDATA As Boolean = False

    ''' <summary>
    ''' Cached copy of the picker format, returned by the shadowing Format property instead of the
    ''' base value.
    ''' </summary>
    Private goFormat As DateTimePickerFormat = DateTimePickerFormat.Short
    Private goCalendar As RadDateTimePickerCalendar
    Private _IsPeriod As Boolean
    ''' <summary>
    ''' True from Enter until the first click in the text box or Leave, so only that first click
    ''' reselects all text.
    ''' </summary>
    Private IsEntered As Boolean = False

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' Setting Nothing while a grid conductor exists is silently ignored; only a non-null
            ' value raises the warning.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If

        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(value As R_ConductorGrid)
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            Dim goClass As Object = Nothing
            ' With no conductor of either kind, the flag keeps its old value and a warning is
            ' shown, so a conductor source must be assigned before any R_Enable property.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    goClass = _Conductor
                Else
                    goClass = _ConductorGrid
                End If
                If goClass IsNot Nothing Then
                    ' While OTHER is true, every assignment is refused with a warning, including
                    ' an assignment of False.
                    If R_EnableOTHER = False Then
                        _ADD = value
                        If _ADD Then
                            ' The conductor is called late-bound through Object, so any conductor
                            ' type with a CollectADD method works; it is only notified when the
                            ' flag becomes True, and clearing the flag does not notify it.
                            goClass.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            Dim goClass As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    goClass = _Conductor
                Else
                    goClass = _ConductorGrid
                End If
                If goClass IsNot Nothing Then
                    If R_EnableOTHER = False Then
                        _EDIT = value
                        If _EDIT Then
                            goClass.CollectEDIT(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(value As Boolean)
            Dim goClass As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    goClass = _Conductor
                Else
                    goClass = _ConductorGrid
                End If
                If goClass IsNot Nothing Then
                    ' The reverse of the check in the ADD and EDIT setters, which keeps OTHER
                    ' mutually exclusive with ADD and EDIT.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER Then
                            goClass.CollectOTHER(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(value As Boolean)
            Dim goClass As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    goClass = _Conductor
                Else
                    goClass = _ConductorGrid
                End If
                If goClass IsNot Nothing Then
                    ' HASDATA has no exclusivity check, so it can be combined with any of the
                    ' other flags.
                    _HASDATA = value
                    If _HASDATA Then
                        goClass.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    Public Overrides Property ThemeClassName() As String
        Get
            ' Reporting the base type name makes the theme engine style this subclass as a
            ' standard date picker; the setter discards assignments.
            Return GetType(RadDateTimePicker).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    <Browsable(True), DefaultValue(System.Windows.Forms.DateTimePickerFormat.Short)>
    Public Overloads Property Format() As DateTimePickerFormat
        Get
            ' Shadows the base Format so the designer default is Short; the setter writes through
            ' to MyBase.Format so both stay in step.
            Return goFormat
        End Get
        Set(value As DateTimePickerFormat)
            goFormat = value
            MyBase.Format = value
        End Set
    End Property

    <Browsable(True), Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_IsPeriod() As Boolean
        Get
            Return _IsPeriod
        End Get
        Set(value As Boolean)
            _IsPeriod = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        MyBase.Format = DateTimePickerFormat.Short
        MyBase.NullableValue = Nothing
        ' The current behavior is assumed to be the calendar behavior; the cast fails if the
        ' picker uses another behavior.
        goCalendar = DirectCast(DateTimePickerElement.CurrentBehavior, RadDateTimePickerCalendar)
        Dim myTextBoxItem As RadTextBoxItem = TryCast(DirectCast(goCalendar.TextBoxElement, RadTextBoxElement).TextBoxItem, RadTextBoxItem)
        ' Reflection is used because MaskBox_LostFocus is a private handler on the calendar
        ' behavior and cannot be unhooked by normal means.
        Dim prop As System.Reflection.EventInfo = myTextBoxItem.GetType().GetEvent("LostFocus")
        Dim h As System.Reflection.MethodInfo = GetType(RadDateTimePickerCalendar).GetMethod("MaskBox_LostFocus", System.Reflection.BindingFlags.NonPublic _
                Or System.Reflection.BindingFlags.Instance)
        Dim d As [Delegate] = [Delegate].CreateDelegate(GetType(EventHandler), goCalendar, h)
        ' RemoveEventHandler only matches a delegate with the same target instance and method, so
        ' the delegate is built on goCalendar itself; it must run before the replacement handler
        ' is added.
        prop.RemoveEventHandler(myTextBoxItem, d)
        ' The replacement handler decides when the original private handler may run.
        AddHandler myTextBoxItem.LostFocus, AddressOf TextBoxItem_LostFocus
        ' Uses the default grey disabled look instead of the theme's disabled styling.
        MyBase.RootElement.UseDefaultDisabledPaint = True
    End Sub

    Public Overrides Sub BeginInit()
        MyBase.BeginInit()
        ' BeginInit is the place the designer-generated code calls first, so the calendar settings
        ' are in place before other properties are loaded.
        Me.DateTimePickerElement.Calendar.HeaderNavigationMode = HeaderNavigationMode.FastNavigationMenu
        ' A culture built with the constructor is writable, which is what lets the next line
        ' replace its DateTimeFormat without an InvalidOperationException.
        Me.DateTimePickerElement.Calendar.Culture = New System.Globalization.CultureInfo(R_GlobalVar.CultureUI.Name)
        ' The calendar keeps the UI culture's names but takes its date patterns from the app's
        ' CultureFormat.
        Me.DateTimePickerElement.Calendar.Culture.DateTimeFormat = R_GlobalVar.CultureFormat.DateTimeFormat
        ' Each call to BeginInit adds another Click handler.
        AddHandler CType(DateTimePickerElement.TextBoxElement, RadTextBoxElement).TextBoxItem.Click, AddressOf Me.TextBoxItem_Click
        DateTimePickerElement.TextBoxElement.MaskType = MaskType.FreeFormDateTime
    End Sub

    Private Sub R_RadDateTimePicker_Initialized(sender As Object, e As System.EventArgs) Handles MyBase.Initialized
        If Not Me.DesignMode Then
            ' Period mode forces a custom format, keeping any CustomFormat already set and falling
            ' back to year-month otherwise.
            If _IsPeriod Then
                Me.Format = DateTimePickerFormat.Custom
                If String.IsNullOrWhiteSpace(Me.CustomFormat) Then
                    Me.CustomFormat = "yyyy-MM"
                End If
            End If
            Dim lcCulture As System.Globalization.CultureInfo = R_GlobalVar.CultureUI
            If lcCulture IsNot Nothing Then
                If _IsPeriod = False Then
                    ' The null text shows the expected pattern, the short or long date pattern
                    ' matching the current Format.
                    DateTimePickerElement.NullText = If(Me.Format = DateTimePickerFormat.Short, R_GlobalVar.CultureFormat.DateTimeFormat.ShortDatePattern, R_GlobalVar.CultureFormat.DateTimeFormat.LongDatePattern)
                Else
                    DateTimePickerElement.NullText = "yyyy-MM"
                End If
            End If

            ' The picker starts empty rather than showing the current date.
            NullableValue = Nothing
        Else
            ' At design time only a fixed placeholder is shown, and no global culture is read.
            MyBase.NullText = "No Date Selected"
        End If
    End Sub

    Private Sub R_RadDateTimePicker_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Opening
        ' An unset value sits at Date.MinValue, so the popup would otherwise open at year 1;
        ' focusing today avoids that.
        If Date.Compare(Me.Value.Date, Date.MinValue) = 0 Then
            Dim rdType As RadDateTimePickerCalendar = DirectCast(DateTimePickerElement.GetCurrentBehavior, RadDateTimePickerCalendar)
            rdType.Calendar.FocusedDate = Date.Now
        End If
    End Sub

    Private Sub TextBoxItem_Click(sender As Object, e As System.EventArgs)
        ' Entering by mouse selects all text, and the click that follows would put the caret
        ' instead, so the selection is applied again once.
        If IsEntered Then
            CType(DateTimePickerElement.TextBoxElement, RadTextBoxElement).TextBoxItem.SelectAll()
        End If
        ' Cleared so that later clicks place the caret normally.
        IsEntered = False
    End Sub

    Private Sub R_RadDateTimePicker_Enter(sender As Object, e As System.EventArgs) Handles Me.Enter
        ' Selects all text so typing replaces the old date.
        IsEntered = True
        CType(DateTimePickerElement.TextBoxElement, RadTextBoxElement).TextBoxItem.SelectAll()
    End Sub

    Private Sub R_RadDateTimePicker_Leave(sender As Object, e As System.EventArgs) Handles Me.Leave
        IsEntered = False
    End Sub

    Private Sub R_RadDateTimePicker_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        Try
            ' Empty or whitespace text clears the value to null instead of being parsed.
            If Not String.IsNullOrWhiteSpace(Me.Text) Then
                If _IsPeriod = False Then
                    ' The text must match the global short or long date pattern exactly; the
                    ' parsed date is not stored back into the picker.
                    Dim ldDate As Date = Date.ParseExact(Me.Text, If(Me.Format = DateTimePickerFormat.Short, R_GlobalVar.CultureFormat.DateTimeFormat.ShortDatePattern, R_GlobalVar.CultureFormat.DateTimeFormat.LongDatePattern), System.Globalization.CultureInfo.CurrentCulture)
                Else
                    Try
                        ' The first character of CustomFormat decides whether the text starts with
                        ' a year or a month.
                        Dim lcSplitStart As String = Me.CustomFormat(0)
                        ' The separator is the first non-letter character of the format, so
                        ' "yyyy-MM" splits on "-".
                        Dim lcSplitItem As String = Me.CustomFormat _
                                                        .Where(Function(x) Not Char.IsLetter(x)) _
                                                        .Select(Function(x) x) _
                                                        .FirstOrDefault
                        Dim lcSplitValue As String() = Me.Text.Split(lcSplitItem)
                        Dim ldDate As Date
                        ' The comparison ignores case. With "MM.yyyy" and a first part of "07",
                        ' the else branch builds the first day of July in the current year.
                        If lcSplitStart.ToLower = "y" Then
                            ldDate = New Date(CInt(lcSplitValue(0)), 1, 1)
                        Else
                            ldDate = New Date(Date.Now.Year, CInt(lcSplitValue(0)), 1)
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Else
                ' Any exception from parsing is caught below and e.Cancel stays unset, so invalid
                ' text does not hold focus.
                MyBase.SetToNullValue()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBoxItem_LostFocus(sender As Object, e As EventArgs)
        ' When there is no value or the text is empty, the calendar's own focus-loss logic is
        ' skipped and the text box is only repainted, so an empty box stays null.
        If Not goCalendar.DateTimePickerElement.Value.HasValue Or CType(goCalendar.TextBoxElement, RadTextBoxElement).TextBoxItem.Text = "" Then
            CType(DirectCast(goCalendar.DateTimePickerElement.TextBoxElement, RadTextBoxElement).TextBoxItem.TextBoxControl, System.Windows.Forms.Control).Invalidate()
            Return
        End If
        ' Otherwise the private handler removed in the constructor is invoked by reflection, with
        ' the text box item as sender, exactly as the original subscription would.
        goCalendar.[GetType]().GetMethod("MaskBox_LostFocus", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).Invoke(goCalendar, New Object() {CType(goCalendar.TextBoxElement, RadTextBoxElement).TextBoxItem, e})
    End Sub
End Class
