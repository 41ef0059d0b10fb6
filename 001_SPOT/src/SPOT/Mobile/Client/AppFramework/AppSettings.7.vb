' Declares a branch of nested settings nodes for the mobile client's view settings: general button
' captions, label appearance, input field appearance, and a drop-down list node that declares no
' members of its own here. Each node inherits MetaStoreContainer and exposes typed property
' objects (StringProperty, FontProperty, ColorProperty) rather than raw values. Every property
' carries a GUID, a caption, an access level and an ordinal as attributes, so that metadata stays
' with the declaration while the property holds only the value object. The label and input field
' nodes give every property a default object in their constructors, while the button node only
' stores whatever caption objects it is given.
#Region "Imports"

Imports SPOT.AppFramework

#End Region

Namespace SPOT.Mobile.Client.AppFramework

	Partial Public Class AppSettings
		Inherits MetaStoreContainer

#Region "Nodes"

		Partial Public Class ViewSettingsNode
			Inherits MetaStoreContainer

#Region "General"

			Partial Public Class ViewSettingsGeneralNode
				Inherits MetaStoreContainer

#Region "Button"

				Partial Public Class ViewSettingsGeneralButtonNode
					Inherits MetaStoreContainer

#Region "Fields"

					''' <summary>
					''' Backing fields for the caption properties below; each holds a reference to a
					''' StringProperty, which the properties read and write directly with no copying
					''' and no check for Nothing.
					''' </summary>
					Private _SuspendButtonCaption As StringProperty
					Private _YesButtonCaption As StringProperty
					Private _ContinueButtonCaption As StringProperty
					Private _ConfirmButtonCaption As StringProperty
					Private _ModifyButtonCaption As StringProperty
					Private _FinishButtonCaption As StringProperty

#End Region

#Region "Properties"

					''' <summary>
					''' Ordinals in this node run from 14 to 19 and are numbered per node, so a
					''' sibling node can reuse them, as the label node's LinkTitleFont does with 14.
					''' Every caption is marked ReadOnly in its AccessAttribute, yet the VB setter
					''' stays Public; the attribute is metadata only and does not stop code from
					''' assigning.
					''' </summary>
					<IDAttribute("{70122DCC-44A3-4B42-BF8E-A42254E973A2}")> _
					<CaptionAttribute("Suspend Button Caption")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(14)> _
					Public Property SuspendButtonCaption As StringProperty
						Get
							Return _SuspendButtonCaption
						End Get
						Set(value As StringProperty)
							' Replaces the stored reference outright, with no validation or change
							' notification, so assigning Nothing makes the getter return Nothing.
							_SuspendButtonCaption = value
						End Set
					End Property
					''' <summary>
					''' Follows the same pattern as SuspendButtonCaption: an explicit backing field,
					''' ReadOnly metadata, and an ordinal one above the previous property.
					''' </summary>
					<IDAttribute("{CB93E854-B3A8-451A-964E-91A35E4DE654}")> _
					<CaptionAttribute("Yes Button Caption")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(15)> _
					Public Property YesButtonCaption As StringProperty
						Get
							Return _YesButtonCaption
						End Get
						Set(value As StringProperty)
							_YesButtonCaption = value
						End Set
					End Property
					<IDAttribute("{8D3CD07F-74C7-4516-9B10-311B1C1D5D41}")> _
					<CaptionAttribute("Continue Button Caption")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(16)> _
					Public Property ContinueButtonCaption As StringProperty
						Get
							Return _ContinueButtonCaption
						End Get
						Set(value As StringProperty)
							_ContinueButtonCaption = value
						End Set
					End Property
					<IDAttribute("{8833C413-A6CC-4169-B006-F82628B79BDF}")> _
					<CaptionAttribute("Confirm Button Caption")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(17)> _
					Public Property ConfirmButtonCaption As StringProperty
						Get
							Return _ConfirmButtonCaption
						End Get
						Set(value As StringProperty)
							_ConfirmButtonCaption = value
						End Set
					End Property
					<IDAttribute("{E0F32F7B-DC25-44A0-993E-5A41B891D284}")> _
					<CaptionAttribute("Modify Button Caption")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(18)> _
					Public Property ModifyButtonCaption As StringProperty
						Get
							Return _ModifyButtonCaption
						End Get
						Set(value As StringProperty)
							_ModifyButtonCaption = value
						End Set
					End Property
					''' <summary>
					''' This is the last button caption, at ordinal 19, and its getter and setter
					''' pass the field through unchanged, as the others do.
					''' </summary>
					<IDAttribute("{FBF7FDB2-3DD4-4C15-9BDE-0416972B9C2D}")> _
					<CaptionAttribute("Finish Button Caption")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(19)> _
					Public Property FinishButtonCaption As StringProperty
						Get
							Return _FinishButtonCaption
						End Get
						Set(value As StringProperty)
							_FinishButtonCaption = value
						End Set
					End Property

#End Region

				End Class

#End Region

#Region "Label Appearance"

				''' <summary>
				''' Holds default fonts for labels in three sizes (regular, small and large), each
				''' in four weights, plus one text color and three link title fonts. Unlike the
				''' button node, its properties are auto-implemented, so the constructor is where
				''' their starting values come from.
				''' </summary>
				Public Class ViewSettingsGeneralLabelAppearanceNode
					Inherits MetaStoreContainer

#Region "Constructors"

					''' <summary>
					''' Sub New without a modifier is Public in a VB class. Each call builds new
					''' FontProperty and ColorProperty objects, so two instances of this node never
					''' share a default object. Every default passes an empty string and False as
					''' the second and third arguments.
					''' </summary>
					Sub New()

						Me.LabelFont = New FontProperty(DALTETECFonts.FieldText, "", False)
						Me.LabelFontBold = New FontProperty(DALTETECFonts.FieldTextBold, "", False)
						Me.LabelFontLight = New FontProperty(DALTETECFonts.FieldTextLight, "", False)
						Me.LabelFontSemibold = New FontProperty(DALTETECFonts.FieldTextSemibold, "", False)
						Me.SmallLabelFont = New FontProperty(DALTETECFonts.SmallFieldText, "", False)
						Me.SmallLabelFontBold = New FontProperty(DALTETECFonts.SmallFieldTextBold, "", False)
						Me.SmallLabelFontLight = New FontProperty(DALTETECFonts.SmallFieldTextLight, "", False)
						Me.SmallLabelFontSemibold = New FontProperty(DALTETECFonts.SmallFieldTextSemibold, "", False)
						Me.LargeLabelFont = New FontProperty(DALTETECFonts.LargeFieldText, "", False)
						Me.LargeLabelFontBold = New FontProperty(DALTETECFonts.LargeFieldTextBold, "", False)
						Me.LargeLabelFontLight = New FontProperty(DALTETECFonts.LargeFieldTextLight, "", False)
						Me.LargeLabelFontSemibold = New FontProperty(DALTETECFonts.LargeFieldTextSemibold, "", False)
						' TextColor is the only ColorProperty among this node's defaults;
						' everything else set here is a FontProperty.
						Me.TextColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
						' Link title fonts come only in regular, bold and light; this node has no
						' semibold link title property to set.
						Me.LinkTitleFont = New FontProperty(DALTETECFonts.LinkTitle, "", False)
						Me.LinkTitleFontBold = New FontProperty(DALTETECFonts.LinkTitleBold, "", False)
						Me.LinkTitleFontLight = New FontProperty(DALTETECFonts.LinkTitleLight, "", False)

					End Sub

#End Region

#Region "Properties"

					''' <summary>
					''' The first twelve properties, at ordinals 1 to 12, are ReadWrite and follow
					''' the constructor's order: regular, small, then large, each as plain, bold,
					''' light and semibold.
					''' </summary>
					<IDAttribute("{6F07964D-4F72-4C9A-A409-96A8B98971C9}")> _
					<CaptionAttribute("Label Font")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(1)> _
					Public Property LabelFont As FontProperty
					<IDAttribute("{D09B97AC-1312-478F-98E6-7FADC3195D77}")> _
					<CaptionAttribute("Label Font Bold")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(2)> _
					Public Property LabelFontBold As FontProperty
					<IDAttribute("{803D7E9D-0159-4757-9072-ED82FEB56638}")> _
					<CaptionAttribute("Label Font Light")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(3)> _
					Public Property LabelFontLight As FontProperty
					<IDAttribute("{ACF37D64-0B4B-4190-874F-BD6DFDC1F497}")> _
					<CaptionAttribute("Label Font Semibold")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(4)> _
					Public Property LabelFontSemibold As FontProperty
					<IDAttribute("{9002207E-54AF-4715-8EBC-7E75E73E7422}")> _
					<CaptionAttribute("Small Label Font")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(5)> _
					Public Property SmallLabelFont As FontProperty
					<IDAttribute("{EE2BE00E-0BBC-479E-A60D-584C037F40BC}")> _
					<CaptionAttribute("Small Label Font Bold")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(6)> _
					Public Property SmallLabelFontBold As FontProperty
					<IDAttribute("{095DB196-110B-495E-A260-5437E9FCC6BF}")> _
					<CaptionAttribute("Small Label Font Light")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(7)> _
					Public Property SmallLabelFontLight As FontProperty
					<IDAttribute("{B5550178-B6FF-428E-9892-783546CEB9ED}")> _
					<CaptionAttribute("Small Label Font Semibold")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(8)> _
					Public Property SmallLabelFontSemibold As FontProperty
					<IDAttribute("{BA434BF9-275D-41F1-8ECE-709756DAA4A1}")> _
					<CaptionAttribute("Large Label Font")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(9)> _
					Public Property LargeLabelFont As FontProperty
					<IDAttribute("{B55753DF-D453-4149-B587-1046DD5A75B4}")> _
					<CaptionAttribute("Large Label Font Bold")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(10)> _
					Public Property LargeLabelFontBold As FontProperty
					<IDAttribute("{7BC3C987-22AB-4ACC-BB39-BB358DE321F8}")> _
					<CaptionAttribute("Large Label Font Light")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(11)> _
					Public Property LargeLabelFontLight As FontProperty
					<IDAttribute("{CF726B3F-4B8B-478B-9D19-C0358979093C}")> _
					<CaptionAttribute("Large Label Font Semibold")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(12)> _
					Public Property LargeLabelFontSemibold As FontProperty
					''' <summary>
					''' From TextColor onward, ordinals 13 to 16 are marked ReadOnly. As with the
					''' button captions, this is attribute metadata only, and the auto-property
					''' setter is still public.
					''' </summary>
					<IDAttribute("{1CFAED8F-BD5B-410C-9A61-B0556DC6DED0}")> _
					<CaptionAttribute("Text Color")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(13)> _
					Public Property TextColor As ColorProperty
					<IDAttribute("{BEB8ECCF-7240-477F-B8D5-0C9ABDD9132D}")> _
					<CaptionAttribute("Link Title Font")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(14)> _
					Public Property LinkTitleFont As FontProperty
					<IDAttribute("{6D1B2D02-B301-4FE6-9DA6-C022EB3764E3}")> _
					<CaptionAttribute("Link Title Font Bold")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(15)> _
					Public Property LinkTitleFontBold As FontProperty
					<IDAttribute("{FC4D38C8-C540-4B8C-AC17-FB588DE421BE}")> _
					<CaptionAttribute("Link Title Font Light")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(16)> _
					Public Property LinkTitleFontLight As FontProperty

#End Region

				End Class

#End Region

#Region "Input Field Appearance"

				''' <summary>
				''' Holds default fonts and colors for input fields, including a separate hint font
				''' and hint text color, with the same four font weights as the label node but no
				''' size variants.
				''' </summary>
				Public Class ViewSettingsGeneralInputFieldAppearanceNode
					Inherits MetaStoreContainer

#Region "Constructors"

					''' <summary>
					''' Each default is a new object for each instance. InputFieldHintFont and
					''' InputFieldFontLight start from the same font value but as two separate
					''' FontProperty objects, so replacing one property leaves the other unchanged.
					''' </summary>
					Public Sub New()

						Me.InputFieldFont = New FontProperty(DALTETECFonts.FieldText, "", False)
						Me.InputFieldFontBold = New FontProperty(DALTETECFonts.FieldTextBold, "", False)
						Me.InputFieldFontLight = New FontProperty(DALTETECFonts.FieldTextLight, "", False)
						Me.InputFieldFontSemibold = New FontProperty(DALTETECFonts.FieldTextSemibold, "", False)
						Me.TextColor = New ColorProperty(DALTETECColor.DarkGray, "", False)
						' The shadow color is derived from Black by calling WithAlpha with 0.5,
						' rather than taken from a named color.
						Me.TextShadowColor = New ColorProperty(DALTETECColor.Black.WithAlpha(0.5), "", False)
						Me.InputFieldHintFont = New FontProperty(DALTETECFonts.FieldTextLight, "", False)
						' The hint color is cast from a raw integer value rather than taken from a
						' named DALTETECColor member.
						Me.InputFieldHintTextColor = New ColorProperty(CType(&HB2B2B2, DALTETECColor), "", False)

					End Sub

#End Region

#Region "Properties"

					''' <summary>
					''' The fonts at ordinals 1 to 4 and 7 are ReadWrite, while the three colors at
					''' 5, 6 and 8 are ReadOnly, so the ReadWrite entries are not contiguous in
					''' ordinal order.
					''' </summary>
					<IDAttribute("{39483ECB-92CB-45FD-8EDF-EBEBE8FAE559}")> _
					<CaptionAttribute("Input Field Font")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(1)> _
					Public Property InputFieldFont As FontProperty
					<IDAttribute("{32F69DFC-B680-4666-A43A-36705B4D7D60}")> _
					<CaptionAttribute("Input Field Font Bold")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(2)> _
					Public Property InputFieldFontBold As FontProperty
					<IDAttribute("{C5CA8C0A-2353-43EF-9AE4-7184C194E423}")> _
					<CaptionAttribute("Input Field Font Light")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(3)> _
					Public Property InputFieldFontLight As FontProperty
					<IDAttribute("{047B1D8B-51E3-467B-97D8-70E08D3940AA}")> _
					<CaptionAttribute("Input Field Font Semibold")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(4)> _
					Public Property InputFieldFontSemibold As FontProperty
					<IDAttribute("{71BDFBD8-0E3A-4E17-823B-E1D833EB0E7E}")> _
					<CaptionAttribute("Text Color")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(5)> _
					Public Property TextColor As ColorProperty
					<IDAttribute("{CD4DAD52-B2DD-4120-BD32-E8DAA524A5A6}")> _
					<CaptionAttribute("Text Shadow Color")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(6)> _
					Public Property TextShadowColor As ColorProperty
					<IDAttribute("{3D9BF37D-771A-42E6-B2A8-6998E76B8F34}")> _
					<CaptionAttribute("Input Field Hint Font")> _
					<AccessAttribute(AccessLevel.ReadWrite)> _
					<OrdinalAttribute(7)> _
					Public Property InputFieldHintFont As FontProperty
					''' <summary>
					''' Its default is the integer-cast color set in the constructor above, so that
					''' literal is where this starting value comes from.
					''' </summary>
					<IDAttribute("{D3E04892-8CC0-486F-B987-66C0B4A75EDF}")> _
					<CaptionAttribute("Input Field Hint Text Color")> _
					<AccessAttribute(AccessLevel.ReadOnly)> _
					<OrdinalAttribute(8)> _
					Public Property InputFieldHintTextColor As ColorProperty

#End Region

				End Class

#End Region

#Region "DropDownList Appearance"

				Partial Public Class ViewSettingsGeneralDropDownListAppearanceNode
					Inherits MetaStoreContainer

#Region "Fields"

#End Region

				End Class

#End Region

			End Class

#End Region

		End Class

#End Region

	End Class

End Namespace
