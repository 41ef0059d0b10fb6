' Declares the settings for the locker drop-off view as three typed properties nested under the
' app's view settings, each a MetaStoreContainer member described by attributes that give it a
' position, a fixed GUID, a caption and public access.
Imports SPOT.AppFramework

Namespace SPOT.Mobile.Client.AppFramework
Partial Public Class AppSettings
    Inherits MetaStoreContainer

    Partial Public Class ViewSettingsNode
        Inherits MetaStoreContainer

        Partial Public Class ViewSettingsLockerDropOffNode
            Inherits MetaStoreContainer

            ''' <summary>
            ''' The view title defaults to "Place Locker Order"; its ordinal of 1 puts it ahead of
            ''' the two icons, which take 2 and 3.
            ''' </summary>
            <Ordinal(1), ID("{0E38099D-3AE9-43C6-B5D5-38D902508827}"), Caption("View Title"), Access(AccessLevel.Public)>
            Public Property ViewTitle As New StringProperty("Place Locker Order", Nothing, False)

            ''' <summary>Locker Bank Info Icon (DPI)</summary>
            <Ordinal(2), ID("{8D82447D-1C6F-41AE-BB81-BAAB91EF49CC}"), Caption("Locker Bank Info Icon"), Tag("DPI"), Access(AccessLevel.Public)>
            Public Property LockerBankInfoIcon As New ImageProperty("Map\Info", 0, 0)

            ''' <summary>Locker Map Icon (DPI)</summary>
            <Ordinal(3), ID("{1CCEAFA6-E23A-40D6-BB2C-11A868F19D7F}"), Caption("Locker Map Icon"), Tag("DPI"), Access(AccessLevel.Public)>
            Public Property LockerMapIcon As New ImageProperty("Lockers\Map", 0, 0)

        End Class

    End Class

End Class
End Namespace
