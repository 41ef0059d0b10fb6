' Holds one shared set of font choices for the mobile client's screens, each a FontInfo built from
' a face name and a number and grouped by the kind of text it styles. Every choice lives in a
' private shared field created once, before any shared member of the class is first used, and a
' read-only shared property of matching name hands back that same object on every call. Headings
' use the TwCenMT faces in Regular and Bold, while menu items, buttons, links, fields and tables
' use OpenSans in its regular, Semibold, Bold and Light weights. No code here reassigns a field,
' so each property yields one object for the life of the process.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework

''' <summary>
''' Class containing font definitions used by DALTETEC.
''' </summary>
Public Class DALTETECFonts

    ''' <summary>
    ''' Largest heading pair, at 31. Each TwCenMT heading pair below uses the same Regular and Bold
    ''' faces and differs only in the number, and both fields of a pair always carry the same
    ''' number.
    ''' </summary>
    Private Shared _MainTitle As New FontInfo("TwCenMT-Regular", 31)
    Private Shared _MainTitleBold As New FontInfo("TwCenMT-Bold", 31)

    ''' <summary>
    ''' The main subtitle is 15, smaller than the menu and view subtitles at 19, so the Main prefix
    ''' does not mean the largest subtitle.
    ''' </summary>
    Private Shared _MainSubtitle As New FontInfo("TwCenMT-Regular", 15)
    Private Shared _MainSubtitleBold As New FontInfo("TwCenMT-Bold", 15)

    ''' <summary>
    ''' Menu titles at 21 sit below view titles at 25 and feature titles at 27.
    ''' </summary>
    Private Shared _MenuTitle As New FontInfo("TwCenMT-Regular", 21)
    Private Shared _MenuTitleBold As New FontInfo("TwCenMT-Bold", 21)

    ''' <summary>
    ''' Menu and view subtitles share TwCenMT at 19 but are separate objects, so changing one pair
    ''' here leaves the other as it is.
    ''' </summary>
    Private Shared _MenuSubtitle As New FontInfo("TwCenMT-Regular", 19)
    Private Shared _MenuSubtitleBold As New FontInfo("TwCenMT-Bold", 19)

    ''' <summary>
    ''' Menu items are the one menu group in OpenSans, and their base style is already Semibold, so
    ''' the Bold variant is only one step heavier.
    ''' </summary>
    Private Shared _MenuItemTitle As New FontInfo("OpenSans-Semibold", 13)
    Private Shared _MenuItemTitleBold As New FontInfo("OpenSans-Bold", 13)

    Private Shared _FeatureTitle As New FontInfo("TwCenMT-Regular", 27)
    Private Shared _FeatureTitleBold As New FontInfo("TwCenMT-Bold", 27)
    ''' <summary>
    ''' FeatureDescription has no bold partner, unlike every other TwCenMT group.
    ''' </summary>
    Private Shared _FeatureDescription As New FontInfo("TwCenMT-Regular", 14)

    ''' <summary>
    ''' View titles at 25 fall between feature titles at 27 and menu titles at 21.
    ''' </summary>
    Private Shared _ViewTitle As New FontInfo("TwCenMT-Regular", 25)
    Private Shared _ViewTitleBold As New FontInfo("TwCenMT-Bold", 25)

    Private Shared _ViewSubtitle As New FontInfo("TwCenMT-Regular", 19)
    Private Shared _ViewSubtitleBold As New FontInfo("TwCenMT-Bold", 19)

    ''' <summary>
    ''' From here down every group uses OpenSans, where the plain face name OpenSans is the regular
    ''' weight beside the Semibold, Bold and Light faces.
    ''' </summary>
    Private Shared _ButtonTitle As New FontInfo("OpenSans", 14)
    Private Shared _ButtonTitleBold As New FontInfo("OpenSans-Bold", 14)

    Private Shared _SmallButtonTitle As New FontInfo("OpenSans", 11)
    ''' <summary>
    ''' The bold variant of small buttons is the Semibold face, so it stays lighter than
    ''' ButtonTitleBold, which uses the Bold face.
    ''' </summary>
    Private Shared _SmallButtonTitleBold As New FontInfo("OpenSans-Semibold", 11)

    ''' <summary>
    ''' Links use the same face and number as small buttons, OpenSans at 11, and add a Light variant
    ''' that small buttons lack.
    ''' </summary>
    Private Shared _LinkTitle As New FontInfo("OpenSans", 11)
    Private Shared _LinkTitleBold As New FontInfo("OpenSans-Bold", 11)
    Private Shared _LinkTitleLight As New FontInfo("OpenSans-Light", 11)

    'Standard font for Fields
    Private Shared _FieldText As New FontInfo("OpenSans", 13)
    ''' <summary>
    ''' Standard field text offers four weights at 13. The small set at 7 and the large set at 19
    ''' below repeat the same four suffixes, so a caller can change size while keeping the weight by
    ''' swapping only the prefix.
    ''' </summary>
    Private Shared _FieldTextSemibold As New FontInfo("OpenSans-Semibold", 13)
    Private Shared _FieldTextBold As New FontInfo("OpenSans-Bold", 13)
    Private Shared _FieldTextLight As New FontInfo("OpenSans-Light", 13)

    'Small font for BPs
    Private Shared _SmallFieldText As New FontInfo("OpenSans", 7)
    ''' <summary>
    ''' At 7 this set carries the smallest number in the class.
    ''' </summary>
    Private Shared _SmallFieldTextSemibold As New FontInfo("OpenSans-Semibold", 7)
    Private Shared _SmallFieldTextBold As New FontInfo("OpenSans-Bold", 7)
    Private Shared _SmallFieldTextLight As New FontInfo("OpenSans-Light", 7)

    'Large Field
    Private Shared _LargeFieldText As New FontInfo("OpenSans", 19)
    Private Shared _LargeFieldTextSemibold As New FontInfo("OpenSans-Semibold", 19)
    Private Shared _LargeFieldTextBold As New FontInfo("OpenSans-Bold", 19)
    Private Shared _LargeFieldTextLight As New FontInfo("OpenSans-Light", 19)

    ''' <summary>
    ''' The header's bold variant is Semibold. Its regular style matches ButtonTitle and
    ''' TableEntryTitle in face and number, yet each is its own object.
    ''' </summary>
    Private Shared _TableHeaderText As New FontInfo("OpenSans", 14)
    Private Shared _TableHeaderTextBold As New FontInfo("OpenSans-Semibold", 14)

    Private Shared _TableEntryTitle As New FontInfo("OpenSans", 14)
    Private Shared _TableEntryTitleLight As New FontInfo("OpenSans-Light", 14)
    Private Shared _TableEntryTitleSemibold As New FontInfo("OpenSans-Semibold", 14)
    Private Shared _TableEntryTitleBold As New FontInfo("OpenSans-Bold", 14)
    ''' <summary>
    ''' Entry text steps down to 13, the same face and number as FieldText, so table rows and form
    ''' fields get matching text.
    ''' </summary>
    Private Shared _TableEntryText As New FontInfo("OpenSans", 13)
    Private Shared _TableEntryTextBold As New FontInfo("OpenSans-Bold", 13)
    Private Shared _TableEntryTextSemibold As New FontInfo("OpenSans-Semibold", 13)
    Private Shared _TableEntryTextLight As New FontInfo("OpenSans-Light", 13)

    ''' <summary>
    ''' Details at 11 complete the table scale of 14 for headers and entry titles, 13 for entry text
    ''' and 11 for details and sub text.
    ''' </summary>
    Private Shared _TableDetailsText As New FontInfo("OpenSans", 11)
    Private Shared _TableDetailsTextBold As New FontInfo("OpenSans-Bold", 11)
    Private Shared _TableDetailsTextSemibold As New FontInfo("OpenSans-Semibold", 11)
    Private Shared _TableDetailsTextLight As New FontInfo("OpenSans-Light", 11)

    ''' <summary>
    ''' Sub text shifts the usual scheme down a weight: its base style is the Light face and its
    ''' Bold variant is plain OpenSans, which gives TableSubTextBold the same face and number as
    ''' TableDetailsText.
    ''' </summary>
    Private Shared _TableSubText As New FontInfo("OpenSans-Light", 11)
    Private Shared _TableSubTextBold As New FontInfo("OpenSans", 11)


    ''' <summary>
    ''' Each property below only returns its backing field without copying, so every call hands out
    ''' the same FontInfo instance, and any change a caller makes to that object is seen by all
    ''' other callers.
    ''' </summary>
    Public Shared ReadOnly Property MainTitle As FontInfo
        Get
            Return _MainTitle
        End Get
    End Property

    Public Shared ReadOnly Property MainTitleBold As FontInfo
        Get
            Return _MainTitleBold
        End Get
    End Property

    Public Shared ReadOnly Property MainSubtitle As FontInfo
        Get
            Return _MainSubtitle
        End Get
    End Property
    Public Shared ReadOnly Property MainSubtitleBold As FontInfo
        Get
            Return _MainSubtitleBold
        End Get
    End Property

    Public Shared ReadOnly Property MenuTitle As FontInfo
        Get
            Return _MenuTitle
        End Get
    End Property

    Public Shared ReadOnly Property MenuTitleBold As FontInfo
        Get
            Return _MenuTitleBold
        End Get
    End Property

    Public Shared ReadOnly Property MenuSubtitle As FontInfo
        Get
            Return _MenuSubtitle
        End Get
    End Property
    Public Shared ReadOnly Property MenuSubtitleBold As FontInfo
        Get
            Return _MenuSubtitleBold
        End Get
    End Property


    Public Shared ReadOnly Property MenuItemTitle As FontInfo
        Get
            Return _MenuItemTitle
        End Get
    End Property
    Public Shared ReadOnly Property MenuItemTitleBold As FontInfo
        Get
            Return _MenuItemTitleBold
        End Get
    End Property
    ''' <summary>
    ''' Feature fonts are the only TwCenMT group with three styles, the third being a 14 description
    ''' font with no bold partner.
    ''' </summary>
    Public Shared ReadOnly Property FeatureTitle As FontInfo
        Get
            Return _FeatureTitle
        End Get
    End Property

    Public Shared ReadOnly Property FeatureTitleBold As FontInfo
        Get
            Return _FeatureTitleBold
        End Get
    End Property

    Public Shared ReadOnly Property FeatureDescription As FontInfo
        Get
            Return _FeatureDescription
        End Get
    End Property
    Public Shared ReadOnly Property ViewTitle As FontInfo
        Get
            Return _ViewTitle
        End Get
    End Property


    Public Shared ReadOnly Property ViewTitleBold As FontInfo
        Get
            Return _ViewTitleBold
        End Get
    End Property
    Public Shared ReadOnly Property ViewSubtitle As FontInfo
        Get
            Return _ViewSubtitle
        End Get
    End Property

    Public Shared ReadOnly Property ViewSubtitleBold As FontInfo
        Get
            Return _ViewSubtitleBold
        End Get
    End Property

    ''' <summary>
    ''' Button getters are the first to return OpenSans fonts; every getter after this one does too.
    ''' </summary>
    Public Shared ReadOnly Property ButtonTitle As FontInfo
        Get
            Return _ButtonTitle
        End Get
    End Property

    Public Shared ReadOnly Property ButtonTitleBold As FontInfo
        Get
            Return _ButtonTitleBold
        End Get
    End Property

    Public Shared ReadOnly Property SmallButtonTitle As FontInfo
        Get
            Return _SmallButtonTitle
        End Get
    End Property

    Public Shared ReadOnly Property SmallButtonTitleBold As FontInfo
        Get
            Return _SmallButtonTitleBold
        End Get
    End Property

    Public Shared ReadOnly Property LinkTitle As FontInfo
        Get
            Return _LinkTitle
        End Get
    End Property

    Public Shared ReadOnly Property LinkTitleBold As FontInfo
        Get
            Return _LinkTitleBold
        End Get
    End Property

    Public Shared ReadOnly Property LinkTitleLight As FontInfo
        Get
            Return _LinkTitleLight
        End Get
    End Property

    ''' <summary>
    ''' Pick SmallFieldText or LargeFieldText with the same suffix to get this weight at 7 or 19
    ''' instead of 13.
    ''' </summary>
    Public Shared ReadOnly Property FieldText As FontInfo
        Get
            Return _FieldText
        End Get
    End Property

    Public Shared ReadOnly Property FieldTextSemibold As FontInfo
        Get
            Return _FieldTextSemibold
        End Get
    End Property

    Public Shared ReadOnly Property FieldTextBold As FontInfo
        Get
            Return _FieldTextBold
        End Get
    End Property

    Public Shared ReadOnly Property FieldTextLight As FontInfo
        Get
            Return _FieldTextLight
        End Get
    End Property

    Public Shared ReadOnly Property SmallFieldText As FontInfo
        Get
            Return _SmallFieldText
        End Get
    End Property

    Public Shared ReadOnly Property SmallFieldTextSemibold As FontInfo
        Get
            Return _SmallFieldTextSemibold
        End Get
    End Property

    Public Shared ReadOnly Property SmallFieldTextBold As FontInfo
        Get
            Return _SmallFieldTextBold
        End Get
    End Property

    Public Shared ReadOnly Property SmallFieldTextLight As FontInfo
        Get
            Return _SmallFieldTextLight
        End Get
    End Property

    Public Shared ReadOnly Property LargeFieldText As FontInfo
        Get
            Return _LargeFieldText
        End Get
    End Property

    Public Shared ReadOnly Property LargeFieldTextSemibold As FontInfo
        Get
            Return _LargeFieldTextSemibold
        End Get
    End Property

    Public Shared ReadOnly Property LargeFieldTextBold As FontInfo
        Get
            Return _LargeFieldTextBold
        End Get
    End Property

    Public Shared ReadOnly Property LargeFieldTextLight As FontInfo
        Get
            Return _LargeFieldTextLight
        End Get
    End Property

    ''' <summary>
    ''' Header text and entry titles share the number 14, so the two differ only by the weight
    ''' chosen.
    ''' </summary>
    Public Shared ReadOnly Property TableHeaderText As FontInfo
        Get
            Return _TableHeaderText
        End Get
    End Property

    Public Shared ReadOnly Property TableHeaderTextBold As FontInfo
        Get
            Return _TableHeaderTextBold
        End Get
    End Property

    Public Shared ReadOnly Property TableEntryTitle As FontInfo
        Get
            Return _TableEntryTitle
        End Get
    End Property

    Public Shared ReadOnly Property TableEntryTitleLight As FontInfo
        Get
            Return _TableEntryTitleLight
        End Get
    End Property

    Public Shared ReadOnly Property TableEntryTitleSemibold As FontInfo
        Get
            Return _TableEntryTitleSemibold
        End Get
    End Property

    Public Shared ReadOnly Property TableEntryTitleBold As FontInfo
        Get
            Return _TableEntryTitleBold
        End Get
    End Property

    Public Shared ReadOnly Property TableEntryText As FontInfo
        Get
            Return _TableEntryText
        End Get
    End Property

    Public Shared ReadOnly Property TableEntryTextBold As FontInfo
        Get
            Return _TableEntryTextBold
        End Get
    End Property

    Public Shared ReadOnly Property TableEntryTextSemibold As FontInfo
        Get
            Return _TableEntryTextSemibold
        End Get
    End Property

    Public Shared ReadOnly Property TableEntryTextLight As FontInfo
        Get
            Return _TableEntryTextLight
        End Get
    End Property

    Public Shared ReadOnly Property TableDetailsText As FontInfo
        Get
            Return _TableDetailsText
        End Get
    End Property

    Public Shared ReadOnly Property TableDetailsTextBold As FontInfo
        Get
            Return _TableDetailsTextBold
        End Get
    End Property

    Public Shared ReadOnly Property TableDetailsTextSemibold As FontInfo
        Get
            Return _TableDetailsTextSemibold
        End Get
    End Property

    Public Shared ReadOnly Property TableDetailsTextLight As FontInfo
        Get
            Return _TableDetailsTextLight
        End Get
    End Property

    ''' <summary>
    ''' Returns the Light face, making this the lightest base style among the table getters.
    ''' </summary>
    Public Shared ReadOnly Property TableSubText As FontInfo
        Get
            Return _TableSubText
        End Get
    End Property

    ''' <summary>
    ''' Despite the name, this returns the regular OpenSans face rather than a Bold one.
    ''' </summary>
    Public Shared ReadOnly Property TableSubTextBold As FontInfo
        Get
            Return _TableSubTextBold
        End Get
    End Property

End Class

End Namespace
