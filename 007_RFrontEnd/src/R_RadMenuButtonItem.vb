' Menu item that hides its own border, drops one child created by the base item and hosts its own
' R_RadButtonElement, whose text, image and alignment are two-way bound to the item. Clicks on
' that element raise the item's Click and close the hosting popup. Through the properties the item
' registers with either an R_Conductor or an R_ConductorGrid, and it reports itself for ADD, EDIT,
' OTHER or HASDATA when the matching flag is set True. The constructors create the button element,
' and ForeColor, R_TextWrap, R_SetFormParent and R_SetSizeItem all depend on it.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Primitives

''' <summary>
''' R_MenuButtonItem Component : Sollania Extention Button Item For Sollania Standard Usage
''' </summary>
Public Class R_RadMenuButtonItem
	Inherits RadMenuButtonItem
#Region "Declaration"
	Implements R_IResourceLanguage
	Implements R_IFontType
	Implements R_IEnableConductor
	Implements R_IRadItem
	Private _ResourceId As String
	Private _FontType As R_FontTypeEnumeration.eFontType = R_FontTypeEnumeration.eFontType.Reguler
	''' <summary>
	''' Only one of these two is meant to be non-null; the R_ConductorSource and
	''' R_ConductorGridSource setters keep that rule.
	''' </summary>
	Public _Conductor As R_Conductor
	Public _ConductorGrid As R_ConductorGrid
	''' <summary>
	''' Flags returned by the R_Enable properties; their setters change them only while a conductor
	''' of either kind is set.
	''' </summary>
	Private _ADD As Boolean = False
	Private _EDIT As Boolean = False
	Private _OTHER As Boolean = False
	Private _HASDATA As Boolean = False
	Private _EnableOnInquiry As Boolean = False
	Private _FormParent As R_FormBase = Nothing
	''' <summary>
	''' Matches the DefaultValue on ForeColor, so the designer treats this colour as unchanged.
	''' </summary>
	Private _FontColor As Color = Color.FromArgb(21, 66, 139)
	''' <summary>
	''' Owner drop-down; it stays Nothing until _SetRadDropDownButton is called, and until then
	''' _ClosePopupDropDownButton does nothing.
	''' </summary>
	Private _RadDropDownButton As R_RadDropDownButton = Nothing
	''' <summary>
	''' Created and added to Children by _CreateButtonElement in both constructors; every property
	''' that forwards to R_ButtonElement reads this reference.
	''' </summary>
	Private _ButtonElement As R_RadButtonElement = Nothing
#End Region

#Region "Sollania Property IResourceLanguage"
	''' <summary>
	''' Sollania Resource Id
	''' </summary>
	<Category("Sollania Resource Language"), _
	Description("Resource Id that will be used to get the related language in resource file.")> _
	Public Property R_ResourceId As String Implements R_IResourceLanguage.R_ResourceId
		Set(value As String)
			_ResourceId = value
		End Set
		Get
			Return _ResourceId
		End Get
	End Property
#End Region

#Region "Sollania Property R_IFontType"
	''' <summary>
	''' Font Type eg: BOLD / ITALIC / UNDERLINE / Etc
	''' </summary>
	<Category("Sollania FrontEnd Library"), DefaultValue(0), _
	Description("Font type that will be used in current control.")> _
	Public Property R_FontType As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
		Set(value As R_FontTypeEnumeration.eFontType)
			_FontType = value
			' The value is stored before setFont runs, so the getter already returns the new type
			' during that call.
			Me.setFont(Me)
		End Set
		Get
			Return _FontType
		End Get
	End Property
#End Region

#Region "Sollania Property R_IEnableConductor"
	<Category("Sollania Conductor Source")> _
	Public Property R_ConductorSource As R_Conductor Implements R_IEnableConductor.R_ConductorSource
		Set(value As R_Conductor)
			' The two sources exclude each other: while a grid source is set, a non-null value is
			' refused with a warning and _Conductor stays Nothing; a Nothing value is ignored
			' without a message.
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
			' Mirror of R_ConductorSource: a grid source is accepted only while no plain conductor
			' is set.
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
			' With neither source set, the value is dropped and a warning is shown, so the
			' conductor source must be assigned before any R_Enable flag. Because loConductor is
			' typed Object, CollectADD is a late-bound call resolved at run time on whichever
			' conductor is present; the plain conductor is used when both are checked.
			If Not _Conductor Is Nothing Or Not _ConductorGrid Is Nothing Then
				If Not _Conductor Is Nothing Then
					loConductor = _Conductor
				Else
					loConductor = _ConductorGrid
				End If

				If Not loConductor Is Nothing Then
					' ADD is refused whenever OTHER is True, even for a False value: with OTHER
					' True, setting ADD to False shows the warning and leaves _ADD as it was.
					If R_EnableOTHER = False Then
						_ADD = value
						' Only a True value is reported to the conductor; setting False just
						' clears the local flag.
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
					' Same rule as ADD: EDIT can't be changed at all while OTHER is True.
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
					' OTHER is accepted only when ADD and EDIT are both False. For example, with
					' ADD True and EDIT False, setting OTHER to True shows the warning and _OTHER
					' stays False.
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
					' HASDATA has no exclusivity rule and can be combined with any of the other
					' three flags.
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

	<Description("Set 'true' if this control are enabled on Inquiry Form"), _
	 Category("Sollania FrontEnd Library"), _
	 Browsable(True), DefaultValue(False)> _
	Public Property R_EnableOnInquiry As Boolean
		Set(value As Boolean)
			_EnableOnInquiry = value
		End Set
		Get
			Return _EnableOnInquiry
		End Get
	End Property
#End Region

#Region "Sollania ForeColor Propery (Visible at Propery Window)"
	''' <summary>
	''' FORE COLOR
	''' </summary>
	<Browsable(True), DefaultValue(GetType(Color), "21, 66, 139")> _
	Public Shadows Property ForeColor() As Color
		Set(value As Color)
			' The colour is kept in _FontColor and pushed onto the button element; reading returns
			' the stored value, not the element's current colour.
			_FontColor = value
			Me.R_ButtonElement.ForeColor = _FontColor
		End Set
		Get
			Return _FontColor
		End Get
	End Property
#End Region

#Region "Sollania Property R_IRadItem"
	''' <summary>
	''' R_FORMPARENT
	''' </summary>
	<Browsable(False), Category("Sollania FrontEnd Library")> _
	Public ReadOnly Property R_FormParent As R_FormBase Implements R_IRadItem.R_FormParent
		Get
			Return _FormParent
		End Get
	End Property

	''' <summary>
	''' TEXT WRAP
	''' </summary>
	<Description("Set 'true' if this control are text wrap"), _
		 Category("Sollania FrontEnd Library"), _
		 Browsable(True), DefaultValue(False)> _
	Public Property R_TextWrap As Boolean
		Set(value As Boolean)
			' No backing field: the wrap setting lives only on the button element.
			Me.R_ButtonElement.TextWrap = value
		End Set
		Get
			Return Me.R_ButtonElement.TextWrap
		End Get
	End Property
	
	Public Property R_ButtonElement() As R_RadButtonElement
		Set(ByVal value As R_RadButtonElement)
			' Only the reference is replaced; the new element isn't added to Children, bound or
			' given the click handler the way _CreateButtonElement does it.
			_ButtonElement = value
		End Set
		Get
			Return _ButtonElement
		End Get
	End Property

#End Region

#Region "Overriding"
       Protected Overrides Sub DisposeManagedResources()
           ' Detaches the click handler attached in _CreateButtonElement, using the same
           ' R_ButtonElement reference it was attached to.
           MyBase.DisposeManagedResources()
           RemoveHandler CType(Me.R_ButtonElement, RadElement).Click, AddressOf R_ButtonElement_Click
       End Sub

#End Region

#Region "Constructor"

       Public Sub New()
		MyBase.new()

		' Order matters: Children(2) is removed before _CreateButtonElement appends the new
		' element, so the index still refers to a child created by the base item.
		Me._HideBorder()
		Me.Children.Remove(Me.Children(2))
		Me._CreateButtonElement()
	End Sub

	Public Sub New(pcText As String)
		MyBase.New(pcText)

		' Same sequence as the parameterless constructor, run after the base item has taken
		' pcText.
		Me._HideBorder()
		Me.Children.Remove(Me.Children(2))
		Me._CreateButtonElement()
	End Sub

#End Region

#Region "Supporting Method START"
#Region "SetFormParent"
	''' <summary>
	''' Set Form Owner
	''' </summary>
	''' <param name="poFormParent"></param>
	Friend Shadows Sub R_SetFormParent(poFormParent As R_FormBase) Implements R_IRadItem.R_SetFormParent
		_FormParent = poFormParent
		' The owner form is also handed to the button element, which must already exist.
		Me.R_ButtonElement.R_FormOwner = poFormParent
	End Sub
#End Region

#Region "Set Resources Id"
	''' <summary>
	''' Execute Resource Mapping
	''' </summary>
	Public Sub R_SetResourcesId() Implements R_IRadItem.R_SetResourcesId
		Me.setTextLanguageBased(Me)
	End Sub
#End Region

#Region "Set SizeItems"
	''' <summary>
	''' Set Size Language
	''' </summary>
	Public Sub R_SetSizeItem(poSize As Size) Implements R_IRadItem.R_SetSizeItem
		' Setting MaxSize to the same value as Size keeps layout from growing the element past the
		' requested size.
		Me.R_ButtonElement.Size = poSize
		Me.R_ButtonElement.MaxSize = poSize
	End Sub
#End Region

#Region "Set Owner RadDropDownButton"
	''' <summary>
	''' Set Owner RadDropDownButton
	''' </summary>
	''' <param name="poRadDropDownButton"></param>
	Friend Sub _SetRadDropDownButton(poRadDropDownButton As R_RadDropDownButton)
		_RadDropDownButton = poRadDropDownButton
	End Sub
#End Region
	''' <summary>
	''' Close Popup RadDropDownButton
	''' </summary>
	Friend Sub _ClosePopupDropDownButton()
		If Not _RadDropDownButton Is Nothing Then
			' HideDropDown is called on the owner registered through _SetRadDropDownButton; with
			' no owner this does nothing.
			_RadDropDownButton.HideDropDown()
		End If
	End Sub
#End Region

#Region "Supporting Method"
	''' <summary>
	''' Hide Border
	''' </summary>
	Private Sub _HideBorder()
		If Not Me.DesignMode Then
			Dim loRadElementTreeExtention As BorderPrimitive
			' Only the first BorderPrimitive among the direct children is switched off. If there
			' is none, nothing changes, and in design mode the border is left as it is.
			loRadElementTreeExtention = TryCast(Me.Children.Where(Function(x) TypeOf x Is BorderPrimitive).FirstOrDefault(), BorderPrimitive)
			If Not loRadElementTreeExtention Is Nothing Then
				loRadElementTreeExtention.ShouldPaint = False
			End If
		End If
	End Sub
#End Region

#Region "Subscribe Method"
	''' <summary>
	''' Create My ButtonElement
	''' </summary>
	Private Sub _CreateButtonElement()
		_ButtonElement = New R_RadButtonElement
		With _ButtonElement
			.CanFocus = False

			' This handler turns a click on the inner element into the item's Click;
			' DisposeManagedResources removes it again.
			AddHandler CType(Me.R_ButtonElement, RadElement).Click, AddressOf R_ButtonElement_Click

			'Binding Image Item
			.ImagePrimitive.BindProperty(ImagePrimitive.ImageIndexProperty, Me, RadButtonItem.ImageIndexProperty, PropertyBindingOptions.TwoWay)
			.ImagePrimitive.BindProperty(ImagePrimitive.ImageProperty, Me, RadButtonItem.ImageProperty, PropertyBindingOptions.TwoWay)
			.ImagePrimitive.BindProperty(ImagePrimitive.ImageKeyProperty, Me, RadButtonItem.ImageKeyProperty, PropertyBindingOptions.TwoWay)

			'Set Default Align
			.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText

			' Added after the base child was removed in the constructor, so it ends up last in
			' Children.
			Me.Children.Add(_ButtonElement)

			'Binding Text Item
			.BindProperty(RadItem.TextProperty, Me, RadItem.TextProperty, PropertyBindingOptions.TwoWay)

			'Set Default Property Overide for Static Class Value
			Me.SetDefaultValueOverride(RadButtonItem.TextImageRelationProperty, Me.R_ButtonElement.TextImageRelation)
			Me.SetDefaultValueOverride(RadButtonItem.ImageAlignmentProperty, Me.R_ButtonElement.ImageAlignment)
			Me.SetDefaultValueOverride(RadButtonItem.TextAlignmentProperty, Me.R_ButtonElement.TextAlignment)

			'Binding Align Item
			.BindProperty(RadButtonItem.TextImageRelationProperty, Me, RadButtonItem.TextImageRelationProperty, PropertyBindingOptions.TwoWay)
			.BindProperty(RadButtonItem.ImageAlignmentProperty, Me, RadButtonItem.ImageAlignmentProperty, PropertyBindingOptions.TwoWay)
			.BindProperty(RadButtonItem.TextAlignmentProperty, Me, RadButtonItem.TextAlignmentProperty, PropertyBindingOptions.TwoWay)
		End With
	End Sub

	''' <summary>
	''' Fire the Click Event
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub R_ButtonElement_Click(sender As Object, e As EventArgs)
		' MyBase.OnClick raises this item's Click for its subscribers.
		MyBase.OnClick(e)

		' After the click, a hosting popup control is closed with reason Mouse; a RadMenu host or
		' a missing element tree leaves everything open.
		If Not Me.ElementTree Is Nothing AndAlso Not TypeOf(Me.ElementTree.Control) Is RadMenu Then
			If TypeOf(Me.ElementTree.Control) Is IPopupControl Then
				CType(Me.ElementTree.Control, IPopupControl).ClosePopup(RadPopupCloseReason.Mouse)
			End If
		End If
	End Sub
#End Region

End Class
