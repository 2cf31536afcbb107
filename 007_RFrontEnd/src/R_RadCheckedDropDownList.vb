' Extends the Telerik checked drop-down list so it can be registered with a form conductor for
' add, edit, other and has-data enabling. It also adds a font-type setting, a way to read the
' checked values as one string, and an optional external check-all box. Only one source is held at
' a time through the properties: either an R_Conductor or an R_ConductorGrid. Turning an enable
' flag on calls that source's matching Collect method, so the source must be assigned before any
' flag is set. The check-all box is wired once, on Initialized. Its state change then checks or
' unchecks every item in one batched update.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Primitives
Imports R_Common
Imports System.ComponentModel

<ToolboxBitmap(GetType(RadCheckedDropDownList))> _
Public Class R_RadCheckedDropDownList
    Inherits RadCheckedDropDownList
    Implements R_IFontType
    Implements R_IEnableConductor

    ''' <summary>
    ''' Conductor this control registers with; the two source properties keep it and _ConductorGrid
    ''' from both being set through them.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' Enable flags: ADD and EDIT each require OTHER to be off, OTHER requires both to be off, and
    ''' HASDATA has no such rule.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    Private _FontType As R_FontTypeEnumeration.eFontType

#Region "Properties"

#Region "Sollania Conductor Source"
    <Category("Sollania Conductor Source")> _
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' Only one source is held. While a grid source is set, the new value is not stored,
            ' and the warning shows when a conductor is being assigned.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania Conductor Source")> _
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal value As R_ConductorGrid)
            ' Mirror of R_ConductorSource: the grid source is stored only while no plain conductor
            ' is held, and assigning Nothing in that case is ignored without a warning.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property
#End Region

#Region "Sollania FrontEnd Library"

#Region "ADD"
    <DefaultValue(False)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal value As Boolean)
            ' Typed as Object so the same CollectADD call works for either conductor type; the
            ' call is late-bound and resolved at run time.
            Dim ldbObject As Object = Nothing

            ' With no conductor of either kind the value is not stored at all and only a warning
            ' appears, so a source has to be assigned first.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then

                ' The plain conductor is preferred when both fields hold a value.
                If _Conductor IsNot Nothing Then
                    ldbObject = _Conductor
                Else
                    ldbObject = _ConductorGrid
                End If

                If ldbObject IsNot Nothing Then
                    ' The OTHER check runs for False as well, so while OTHER is on, even clearing
                    ' ADD shows the warning and leaves _ADD unchanged.
                    If R_EnableOTHER = False Then
                        _ADD = value
                        ' The conductor is told only when the flag turns on; setting it to False
                        ' does not call anything on the conductor.
                        If _ADD Then ldbObject.CollectADD(Me)
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property
#End Region

#Region "EDIT"
    <DefaultValue(False)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal value As Boolean)
            Dim ldbObject As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then

                If _Conductor IsNot Nothing Then
                    ldbObject = _Conductor
                Else
                    ldbObject = _ConductorGrid
                End If

                If ldbObject IsNot Nothing Then
                    ' Same exclusivity as ADD: _EDIT changes only while OTHER is off.
                    If R_EnableOTHER = False Then
                        _EDIT = value
                        If _EDIT Then ldbObject.CollectEDIT(Me)
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property
#End Region

#Region "OTHER"
    <DefaultValue(False)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(ByVal value As Boolean)
            Dim ldbObject As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then

                If _Conductor IsNot Nothing Then
                    ldbObject = _Conductor
                Else
                    ldbObject = _ConductorGrid
                End If

                If ldbObject IsNot Nothing Then
                    ' Both getters are evaluated; for example ADD=True with EDIT=False already
                    ' blocks any change to OTHER.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER Then ldbObject.CollectOTHER(Me)
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property
#End Region

#Region "HASDATA"
    <DefaultValue(False)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(ByVal value As Boolean)
            Dim ldbObject As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then

                If _Conductor IsNot Nothing Then
                    ldbObject = _Conductor
                Else
                    ldbObject = _ConductorGrid
                End If

                If ldbObject IsNot Nothing Then
                    ' No exclusivity check here: the presence of a conductor is the only
                    ' condition.
                    _HASDATA = value
                    If _HASDATA Then ldbObject.CollectHASDATA(Me)
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property
#End Region

#End Region

#Region "Property R_FontType"
    <Browsable(True)> _
    <DefaultValue(0)> _
    <Category("Sollania FrontEnd Library")> _
    Public Property R_FontType As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(value As R_FontTypeEnumeration.eFontType)
            ' The value is stored before the helper runs, so anything the helper reads from
            ' R_FontType sees the new setting.
            _FontType = value
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property
#End Region

    Public Overrides ReadOnly Property ThemeClassName() As String
        Get
            ' Reports the base Telerik type name so theme styling defined for
            ' RadCheckedDropDownList is applied to this subclass.
            Return GetType(RadCheckedDropDownList).FullName
        End Get
    End Property

    ''' <summary>
    ''' External box that checks or unchecks all items; it must be assigned before Initialized fires
    ''' for its handler to be attached.
    ''' </summary>
    Private _CheckAllCheckBox As R_RadCheckBox = Nothing
    Public Property R_CheckAllCheckBox() As R_RadCheckBox
        Get
            Return _CheckAllCheckBox
        End Get
        Set(value As R_RadCheckBox)
            _CheckAllCheckBox = value
        End Set
    End Property

#End Region

#Region "Function"

    ''' <summary>
    ''' Joins the Value of each checked item, in CheckedItems order, with pcSeparator between
    ''' entries and none before the first or after the last. With nothing checked it returns an
    ''' empty string. On an exception it shows the error and returns whatever had been built so far.
    ''' </summary>
    Public Function R_GetValue(pcSeparator As String) As String
        Dim leEx As New R_Common.R_Exception
        Dim lcReturn As String = String.Empty
        Dim i As Integer = 0
        Try
            If CheckedItems IsNot Nothing Then
                For i = 0 To CheckedItems.Count - 1
                    ' Example: checked values A, B, C with separator "," give "A" then "A,B" then
                    ' "A,B,C".
                    lcReturn += IIf(i = 0, CheckedItems(i).Value.ToString(), pcSeparator + CheckedItems(i).Value.ToString())
                Next
            End If
        Catch ex As Exception
            leEx.Add(ex)
        End Try

        If leEx.Haserror = True Then
            ' The hosting form must be an R_FormBase for this cast to succeed.
            CType(FindForm(), R_FormBase).R_DisplayException(leEx)
        End If
        Return lcReturn
    End Function

#End Region

#Region "Private Event Method"
    Private Sub R_RadCheckBox_CheckStateChanging(sender As Object, e As CheckStateChangingEventArgs)
        Dim leEx As New R_Common.R_Exception
        Dim lcCheckedItem As System.Text.StringBuilder
        Try
            ' The item-checking handler is detached for the bulk change below and reattached
            ' afterwards, so the per-item Checked assignments do not pass through it.
            RemoveHandler Me.ItemCheckedChanging, AddressOf R_RadCheckedDropDownList_ItemCheckedChanging
            ' BeginUpdate and EndUpdate bracket the loop so the element refreshes once rather than
            ' after every item.
            Me.CheckedDropDownListElement.BeginUpdate()
            lcCheckedItem = New System.Text.StringBuilder
            For Each lcItem As RadCheckedListDataItem In Me.Items
                ' Only an explicit Checked state checks everything; Unchecked and Indeterminate
                ' both uncheck every item.
                lcItem.Checked = IIf(e.NewValue = Windows.Forms.CheckState.Checked, True, False)
                If lcItem.Checked = True Then
                    ' Each checked item's text is followed by ";", so items Red and Blue produce
                    ' "Red;Blue;".
                    lcCheckedItem.Append(lcItem.Text + ";")
                End If
            Next
            ' The editable text is replaced with the built list, which is empty after unchecking
            ' all.
            Me.CheckedDropDownListElement.EditableElementText = lcCheckedItem.ToString()
            Me.CheckedDropDownListElement.EndUpdate()
            AddHandler Me.ItemCheckedChanging, AddressOf R_RadCheckedDropDownList_ItemCheckedChanging
        Catch ex As Exception
            leEx.Add(ex)
        End Try


        If leEx.Haserror = True Then
            CType(FindForm(), R_FormBase).R_DisplayException(leEx)
        End If
    End Sub
#End Region


    Private Sub R_RadCheckedDropDownList_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Skipped in the designer so the handler attaches only at run time; a box assigned after
        ' initialization is never wired.
        If _CheckAllCheckBox IsNot Nothing AndAlso Not Me.DesignMode Then
            AddHandler _CheckAllCheckBox.CheckStateChanging, AddressOf R_RadCheckBox_CheckStateChanging
        End If
    End Sub

    Private Sub R_RadCheckedDropDownList_ItemCheckedChanging(sender As Object, e As RadCheckedListDataItemCancelEventArgs)
    End Sub
End Class
