' Combo box menu item whose AutoCompleteMode, DropDownStyle and R_LimitToList are kept in fields
' and pushed to the inner ComboBoxElement. The constructor applies the defaults SuggestAppend,
' DropDownList and True and hides the item's border outside design mode. The item registers with
' either an R_Conductor or an R_ConductorGrid, keeps OTHER exclusive with ADD and EDIT, and
' reports only True flags to the conductor. R_SetFormParent only stores the form, R_SetResourcesId
' does nothing and R_SetSizeItem caps the element's size.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Primitives

''' <summary>
''' R_RadMenuComboItem Component : Sollania Extention Combo Item For Sollania Standard Usage
''' </summary>
Public Class R_RadMenuComboItem
	Inherits RadMenuComboItem
#Region "Declaration"
	Implements R_IFontType
	Implements R_IEnableConductor
	Implements R_IRadItem
	''' <summary>
	''' Only one of these two is meant to be non-null; the R_ConductorSource and
	''' R_ConductorGridSource setters enforce that rule.
	''' </summary>
	Public _Conductor As R_Conductor
	Public _ConductorGrid As R_ConductorGrid
	Private _ADD As Boolean = False
	Private _EDIT As Boolean = False
	Private _OTHER As Boolean = False
	Private _HASDATA As Boolean = False
	''' <summary>
	''' There is no initializer, so the type starts at the enum's zero value until R_FontType is
	''' set.
	''' </summary>
	Private _FontType As R_FontTypeEnumeration.eFontType
	''' <summary>
	''' These defaults match the DefaultValue attributes of the matching properties, and the
	''' constructor pushes them to ComboBoxElement.
	''' </summary>
	Private goAutoComplete As Windows.Forms.AutoCompleteMode = AutoCompleteMode.SuggestAppend
	Private goDropDownStyle As RadDropDownStyle = RadDropDownStyle.DropDownList
	Private _Limit As Boolean = True
	Private _FormParent As R_FormBase = Nothing
#End Region

#Region "Sollania Property R_IEnableConductor"
	<Category("Sollania Conductor Source")> _
	Public Property R_ConductorSource As R_Conductor Implements R_IEnableConductor.R_ConductorSource
		Set(value As R_Conductor)
			' While a grid source is set, a non-null conductor is refused with a warning; a
			' Nothing value is ignored without a message.
			If _ConductorGrid Is Nothing Then
				_Conductor = value
			Else
				If Not value Is Nothing Then
					MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
				End If
			End If
		End Set
		Get
			Return _Conductor
		End Get
	End Property

	<Category("Sollania Conductor Source")> _
	Public Property R_ConductorGridSource As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
		Set(value As R_ConductorGrid)
			' A grid source is accepted only while no plain conductor is set.
			If _Conductor Is Nothing Then
				_ConductorGrid = value
			Else
				If Not value Is Nothing Then
					MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
				End If
			End If
		End Set
		Get
			Return _ConductorGrid
		End Get
	End Property

	<Category("Sollania FrontEnd Library"), DefaultValue(False)> _
	Public Property R_EnableADD As Boolean Implements R_IEnableConductor.R_EnableADD
		Set(value As Boolean)
			Dim loConductor As Object = Nothing
			' Without a conductor the flag isn't stored, so the conductor source must be set
			' first. The call on the Object variable is late-bound, so CollectADD is resolved at
			' run time on either conductor type.
			If Not _Conductor Is Nothing Or Not _ConductorGrid Is Nothing Then
				If Not _Conductor Is Nothing Then
					loConductor = _Conductor
				Else
					loConductor = _ConductorGrid
				End If

				If Not loConductor Is Nothing Then
					' ADD is refused while OTHER is True, and this applies to False values too.
					If R_EnableOTHER = False Then
						_ADD = value
						If _ADD = True Then
							loConductor.CollectADD(Me)
						End If
					Else
						MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", _
							   MsgBoxStyle.Exclamation, "Warning")
					End If
				End If
			Else
				MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
			End If
		End Set
		Get
			Return _ADD
		End Get
	End Property

	<Category("Sollania FrontEnd Library"), DefaultValue(False)> _
	Public Property R_EnableEDIT As Boolean Implements R_IEnableConductor.R_EnableEDIT
		Set(value As Boolean)
			Dim loConductor As Object = Nothing
			If Not _Conductor Is Nothing Or Not _ConductorGrid Is Nothing Then
				If Not _Conductor Is Nothing Then
					loConductor = _Conductor
				Else
					loConductor = _ConductorGrid
				End If

				If Not loConductor Is Nothing Then
					' EDIT follows the same rule as ADD and is locked while OTHER is True.
					If R_EnableOTHER = False Then
						_EDIT = value
						If _EDIT = True Then
							loConductor.CollectEDIT(Me)
						End If
					Else
						MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", _
							   MsgBoxStyle.Exclamation, "Warning")
					End If
				End If
			Else
				MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
			End If
		End Set
		Get
			Return _EDIT
		End Get
	End Property

	<Category("Sollania FrontEnd Library"), DefaultValue(False)> _
	Public Property R_EnableOTHER As Boolean Implements R_IEnableConductor.R_EnableOTHER
		Set(value As Boolean)
			Dim loConductor As Object = Nothing

			If Not _Conductor Is Nothing Or Not _ConductorGrid Is Nothing Then
				If Not _Conductor Is Nothing Then
					loConductor = _Conductor
				Else
					loConductor = _ConductorGrid
				End If

				If Not loConductor Is Nothing Then
					' OTHER needs ADD and EDIT both False: with ADD True and EDIT False, setting
					' OTHER to True shows the warning and _OTHER stays False.
					If R_EnableADD = False And R_EnableEDIT = False Then
						_OTHER = value
						If _OTHER = True Then
							loConductor.CollectOTHER(Me)
						End If
					Else
						MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", _
							   MsgBoxStyle.Exclamation, "Warning")
					End If
				End If
			Else
				MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
			End If

		End Set
		Get
			Return _OTHER
		End Get
	End Property

	<Category("Sollania FrontEnd Library"), DefaultValue(False)> _
	Public Property R_EnableHASDATA As Boolean Implements R_IEnableConductor.R_EnableHASDATA
		Set(value As Boolean)
			Dim loConductor As Object = Nothing
			If Not _Conductor Is Nothing Or Not _ConductorGrid Is Nothing Then
				If Not _Conductor Is Nothing Then
					loConductor = _Conductor
				Else
					loConductor = _ConductorGrid
				End If

				If Not loConductor Is Nothing Then
					' HASDATA has no exclusivity rule; only a True value is reported to the
					' conductor.
					_HASDATA = value
					If _HASDATA = True Then
						loConductor.CollectHASDATA(Me)
					End If
				End If
			Else
				MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
			End If
		End Set
		Get
			Return _HASDATA
		End Get
	End Property
#End Region

#Region "Sollania Property R_IFontType"
	''' <summary>
	''' Font Type eg: BOLD / ITALIC / UNDERLINE / Etc
	''' </summary>
	<Category("Sollania FrontEnd Library"), _
	Browsable(True)> _
	Public Property R_FontType As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
		Set(value As R_FontTypeEnumeration.eFontType)
			_FontType = value
			' The type is stored before setFont runs, so R_FontType already returns it during that
			' call.
			Me.setFont(Me)
		End Set
		Get
			Return _FontType
		End Get
	End Property
#End Region

#Region "Autocomplete Item"
	''' <summary>
	''' Set or return the best matching still reachable in the underlying list of items in the combobox
	''' </summary>
	<Category("Sollania FrontEnd Library"), DefaultValue(Windows.Forms.AutoCompleteMode.SuggestAppend), Browsable(True)> _
	Public Overloads Property AutoCompleteMode As Windows.Forms.AutoCompleteMode
		Set(ByVal value As Windows.Forms.AutoCompleteMode)
			goAutoComplete = value
			' The getter returns the field, so a mode set directly on ComboBoxElement isn't
			' reflected here.
			Me.ComboBoxElement.AutoCompleteMode = value
		End Set
		Get
			Return goAutoComplete
		End Get
	End Property

	''' <summary>
	''' DropDownStyle
	''' </summary>
	<Category("Sollania FrontEnd Library"), DefaultValue(RadDropDownStyle.DropDownList), Browsable(True)> _
	Public Overloads Property DropDownStyle() As RadDropDownStyle
		Set(ByVal value As RadDropDownStyle)
			goDropDownStyle = value
			' Same pattern as AutoCompleteMode: the field is the value reported, and the element
			' receives a copy.
			Me.ComboBoxElement.DropDownStyle = value
		End Set
		Get
			Return goDropDownStyle
		End Get
	End Property

	''' <summary>
	''' Set the object to limit the user from typing any text not in the list
	''' </summary>
	<Browsable(True), _
	DefaultValue(True), _
	Category("Sollania FrontEnd Library"), _
	Description("Set True if limit the input from the list")> _
	Public Overloads Property R_LimitToList() As Boolean
		Set(value As Boolean)
			_Limit = value
			' The limit is applied through the element's AutoCompleteAppend helper.
			Me.ComboBoxElement.AutoCompleteAppend.LimitToList = _Limit
		End Set
		Get
			Return _Limit
		End Get
	End Property
#End Region

#Region "Form Parent"
	''' <summary>
	''' Get Form Command Object Parent
	''' </summary>
	<Browsable(False), Category("Sollania FrontEnd Library")> _
	Public ReadOnly Property R_FormParent As R_FormBase Implements R_IRadItem.R_FormParent
		Get
			Return _FormParent
		End Get
	End Property
#End Region

#Region "Constructor"
	''' <summary>
	''' New Component
	''' </summary>
	Public Sub New()
		MyBase.new()

		' Running the setters with the field defaults brings ComboBoxElement in line with them.
		' The limit flag is written directly instead of through R_LimitToList, which has the same
		' effect.
		Me.AutoCompleteMode = goAutoComplete
		Me.DropDownStyle = goDropDownStyle
		Me.ComboBoxElement.AutoCompleteAppend.LimitToList = _Limit

		'Hide Border
		If Not Me.DesignMode Then
			Dim loRadElementTreeExtention As BorderPrimitive
			' Only the first BorderPrimitive among the direct children stops painting; if there is
			' none, nothing changes.
			loRadElementTreeExtention = TryCast(Me.Children.Where(Function(x) TypeOf x Is BorderPrimitive).FirstOrDefault(), BorderPrimitive)
			If Not loRadElementTreeExtention Is Nothing Then
				loRadElementTreeExtention.ShouldPaint = False
			End If
		End If
	End Sub

#End Region

#Region "Supporting Method"
#Region "SetFormParent"
	''' <summary>
	''' Set Form Owner
	''' </summary>
	''' <param name="poFormParent"></param>
	Friend Shadows Sub R_SetFormParent(poFormParent As R_FormBase) Implements R_IRadItem.R_SetFormParent
		' Only stored; unlike the setters above, nothing inside the item is told about the form.
		_FormParent = poFormParent
	End Sub

	''' <summary>
	''' Empty body: this item does no resource mapping.
	''' </summary>
	Public Sub R_SetResourcesId() Implements R_IRadItem.R_SetResourcesId
	End Sub

	Public Sub R_SetSizeItem(poSize As Size) Implements R_IRadItem.R_SetSizeItem
		' Only MaxSize is set, not Size, so poSize acts as an upper bound for the combo element.
		Me.ComboBoxElement.MaxSize = poSize
	End Sub
#End Region
#End Region
End Class
