' Describes a mobile client application to the app framework and builds a ready instance of it.
' The shared GetAppAsync factory creates the app and fills an AppRuntimeContext with app and
' instance identity plus DPI and language value tags. It then calls InitializeSettings, which
' loads the embedded metastore cache into the settings tree, applies caller overrides and finally
' derives styling values through InitializeCustomizations. After that the factory copies platform
' services from the handler and awaits platform initialisation, then the overridable
' InitializeAppAsync hook. Build identity and version come lazily from an embedded JSON resource,
' and lifecycle calls only change the state reported by State.
Imports SPOT.AppFramework
Imports SPOT.AppFramework.Extensions
Imports Newtonsoft.Json
Imports System.Threading.Tasks
Imports System.Reflection
Imports System.Text
Imports System.Runtime.CompilerServices
Namespace SPOT.Mobile.Client.AppFramework

    ''' <summary>
    ''' Metadata members return fixed values; lifecycle, topology and registration members report
    ''' success, and only Run, Restart, Pause and Stop change the reported state.
    ''' </summary>
    Public Class App
        Inherits Global.SPOT.AppFramework.App

        ''' <summary>
        ''' Created by DefaultProperties on first read and Nothing until then.
        ''' </summary>
        Dim properties As SortedDictionary(Of String, String)
        ''' <summary>
        ''' Read by State; starts at INITIAL and is changed only by Run, Restart, Pause and Stop.
        ''' </summary>
        Dim currentAppState As AppState = AppState.INITIAL
        ''' <summary>
        ''' Root of the settings tree returned by Settings; ResetSettings swaps in a fresh instance.
        ''' </summary>
        Dim config As New AppSettings
        ''' <summary>
        ''' Cache for Version, filled on its first read from BuildInfo.Version.
        ''' </summary>
        Dim ver As Global.SPOT.AppFramework.Version

        ''' <summary>
        ''' Overridable hook awaited by GetAppAsync as its last step, after settings and platform
        ''' initialisation; this default completes at once with SUCCESS and True.
        ''' </summary>
        Public Overridable Function InitializeAppAsync() As Task(Of OperationResult(Of Boolean))
            Return (Task.FromResult(New OperationResult(Of Boolean) With {.Status = ResultStatus.SUCCESS, .Result = True}))
        End Function

        ''' <summary>
        ''' Stamped as AppID on every entry of Components and as SPApplicationID on the metastore
        ''' node instances handled in InitializeSettings.
        ''' </summary>
        Public Overrides ReadOnly Property InstanceID As Guid = Guid.Parse("{9F21FFEF-81D1-48CD-9DDE-6813E6DCD8FB}")
        Public Overrides ReadOnly Property LexicalKey As String = "MDCM"
        Public Overrides ReadOnly Property InstancingMode As AppInstancingMode = AppInstancingMode.MULTI_INSTANCE
        Public Overrides ReadOnly Property SupportedIsolationLevels As AppIsolationLevel = (AppIsolationLevel.PROCESS Or AppIsolationLevel.APPDOMAIN Or AppIsolationLevel.THREAD)
        Public Overrides ReadOnly Property NuGetPackageID As String = "SPOT.Mobile.Client.AppFramework"
        Public Overrides ReadOnly Property Name As String = "VELRENIA Mobile"
        Public Overrides ReadOnly Property Description As String = "VELRENIA Mobile Application"
        Public Overrides ReadOnly Property ScriptDefaultImports As IEnumerable(Of String) = New String() {}
        Public Overrides ReadOnly Property ScriptDefaultReferences As IEnumerable(Of Type) = New Type() {}
        Public Overrides ReadOnly Property TypesWithAppMethods As IEnumerable(Of Type) = New Type() {}
        ''' <summary>
        ''' Nothing rather than an empty list, so readers must test for Nothing before enumerating.
        ''' </summary>
        Public Overrides ReadOnly Property AppDependencies As List(Of Guid) = Nothing
        ''' <summary>
        ''' Lock object used only by the BuildInfo getter.
        ''' </summary>
        Dim InitObject As New Object
        ''' <summary>
        ''' Must be set before InitializeSettings, which reads Context.AppInstance.InstanceID to key
        ''' instance-level values; GetAppAsync assigns it before that call.
        ''' </summary>
        Public Property Context As AppRuntimeContext
        ''' <summary>
        ''' GetAppAsync sets this, Logger, Alerter, HTTPWebRequestFactory,
        ''' SQLiteDBConnectionProvider, UserAgent, OSDescription and CountryCode only after
        ''' InitializeSettings has run, so none of them is available during settings initialisation.
        ''' </summary>
        Public Property PlatformHandler As IAppPlatformHandler
        Public Property Logger As ILog
        Public Property SQLiteDBConnectionProvider As ISQLiteConnectionProvider
        Public Property Alerter As IUIAlertWindow
        Public Property HTTPWebRequestFactory As IHttpWebRequestFactory
        Public Property UserAgent As String
        Public Property LanguageCode As String
        Public Property OSDescription As String
        Public Property CountryCode As String
        ''' <summary>
        ''' Backing field for BuildInfo, Nothing until the first read.
        ''' </summary>
        Dim bi As BuildInfo
        Public ReadOnly Property BuildInfo As BuildInfo
            Get
                ' Double-checked locking: the outer test skips the lock once loaded, and the inner
                ' test stops a thread that waited on InitObject from parsing the resource a second
                ' time.
                If bi Is Nothing Then
                    SyncLock InitObject
                        If bi Is Nothing Then
                            ' The resource is looked up in the assembly of App itself, so
                            ' subclasses in other assemblies still read this build info; it is
                            ' decoded as UTF-8 and supplies both Version and the AppInstanceID
                            ' used by GetAppAsync.
                            Dim d = Global.SPOT.AppFramework.Extensions.ExtractResourceBytes(GetType(App).GetTypeInfo().Assembly, "SPOT.Mobile.Client.AppFramework.buildinfo.json")
                            Dim s = Encoding.UTF8.GetString(d, 0, d.Length)
                            bi = JsonConvert.DeserializeObject(Of BuildInfo)(s)
                        End If
                    End SyncLock
                End If
                Return bi
            End Get
        End Property

        Public Overrides ReadOnly Property Version As Global.SPOT.AppFramework.Version
            Get
                ' Parsed from the BuildInfo version string on first read, which also triggers
                ' loading of the build info, and reused from ver afterwards.
                If ver Is Nothing Then
                    ver = New Global.SPOT.AppFramework.Version(Me.BuildInfo.Version)
                End If
                Return ver
            End Get
        End Property

        Public Overrides ReadOnly Property ImageBytes As Byte()
            Get
                ' Extracted from the embedded logo resource on each read; nothing is cached.
                Return (ExtractResourceBytes(GetType(App), "SPOT.Mobile.Client.AppFramework.Logo.png"))
            End Get
        End Property

        Public Overrides ReadOnly Property ValueTagTypes As SortedDictionary(Of String, List(Of String))
            Get
                ' A new dictionary is built on every read, so a caller's edits never reach later
                ' readers. The DPI values are exactly those GetAppAsync can assign, and LANG lists
                ' lower-case codes, the form GetAppAsync writes after ToLower.
                Return (New SortedDictionary(Of String, List(Of String)) From {
                  {"LANG", New List(Of String) From {{"en"}, {"de"}, {"fr"}, {"es"}}},
                  {"DPI", New List(Of String) From {{"1"}, {"2"}, {"3"}}}
               })
            End Get
        End Property

        Public Overrides ReadOnly Property Settings As MetaStoreNode
            Get
                ' Returns whichever config object is current; after ResetSettings this is a new
                ' tree, while references taken earlier still point at the old one.
                Return (config)
            End Get
        End Property

        Public Overrides ReadOnly Property SettingsRootType As Type
            Get
                Return (GetType(App))
            End Get
        End Property

        Public Overrides ReadOnly Property State As AppState
            Get
                Return (currentAppState)
            End Get
        End Property

        Public Overrides ReadOnly Property DefaultProperties As SortedDictionary(Of String, String)
            Get
                ' Same double-checked pattern as BuildInfo, here guarded by InitLock. The
                ' dictionary is created once and the same instance is returned afterwards, so an
                ' edit made through one reader is seen by every later reader.
                If (properties Is Nothing) Then
                    SyncLock InitLock
                        If (properties Is Nothing) Then
                            properties = New SortedDictionary(Of String, String)
                            ' The diagnostic level is stored as the string "0", like every value
                            ' in this dictionary.
                            properties("DIAGNOSTIC_LEVEL") = "0"
                        End If
                    End SyncLock
                End If
                Return (properties)
            End Get
        End Property

        Public Overrides ReadOnly Property Components As List(Of AppComponentInfo)
            Get
                ' Rebuilt on every read with three entries, two PLATFORM_APP components and one
                ' SERVICE component, each tied to this app through AppID.
                Dim result As New List(Of AppComponentInfo)
                Dim componentInfo As AppComponentInfo
                ' --------------------------------------------------------------------------------
                componentInfo = New AppComponentInfo
                componentInfo.AppID = Me.InstanceID
                componentInfo.InstanceID = Guid.Parse("{0CA762C3-2807-4FF4-B38A-47F7F8599F47}")
                componentInfo.Name = "VELRENIA Mobile iOS App"
                componentInfo.LexicalKey = "IOS"
                componentInfo.Description = "VELRENIA Mobile iOS App"
                componentInfo.DistributionRelativeSpecifier = "SPOT.Mobile.Client.IOS"
                componentInfo.Platform = "IOS"
                componentInfo.ComponentType = AppComponentType.PLATFORM_APP
                result.Add(componentInfo)
                ' --------------------------------------------------------------------------------
                componentInfo = New AppComponentInfo
                componentInfo.AppID = Me.InstanceID
                componentInfo.InstanceID = Guid.Parse("{D82C6E26-3B7D-4AD5-B0A4-CFD421DE78CB}")
                componentInfo.Name = "VELRENIA Mobile Android App"
                componentInfo.LexicalKey = "ANDROID"
                componentInfo.Description = "VELRENIA Mobile Android App"
                componentInfo.DistributionRelativeSpecifier = "SPOT.Mobile.Client.Android"
                componentInfo.Platform = "Android"
                componentInfo.ComponentType = AppComponentType.PLATFORM_APP
                result.Add(componentInfo)
                ' --------------------------------------------------------------------------------
                componentInfo = New AppComponentInfo
                componentInfo.AppID = Me.InstanceID
                componentInfo.InstanceID = Guid.Parse("{477BB293-8E47-4D9D-BCD2-8EB67A704412}")
                componentInfo.Name = "VELRENIA Mobile Service"
                componentInfo.LexicalKey = "SERVICE"
                componentInfo.Description = "VELRENIA Service (FOR TESTING ONLY)"
                componentInfo.DistributionRelativeSpecifier = "SPOT.Mobile.Client.Service"
                componentInfo.Platform = "IIS"
                componentInfo.ComponentType = AppComponentType.SERVICE
                result.Add(componentInfo)
                ' --------------------------------------------------------------------------------
                Return (result)
            End Get
        End Property

        ''' <summary>
        ''' Reports True and keeps no record of the component.
        ''' </summary>
        Public Overrides Function RegisterComponent(component As AppComponent) As OperationResult(Of Boolean)
            Return (True)
        End Function

        Public Overrides Sub ResetSettings()
            ' Values bound by InitializeSettings and InitializeCustomizations are not carried into
            ' the new tree.
            config = New AppSettings
        End Sub

        ''' <summary>
        ''' None of the lifecycle methods checks the current state, so any order is accepted; for
        ''' example Pause right after Stop moves INITIAL straight to PAUSED.
        ''' </summary>
        Public Overrides Function Pause() As OperationResult(Of Boolean)
            currentAppState = AppState.PAUSED
            Return (True)
        End Function

        ''' <summary>
        ''' Ignores its context and ends in RUNNING, the same state Run produces.
        ''' </summary>
        Public Overrides Function Restart(r As AppRuntimeContext) As OperationResult(Of Boolean)
            currentAppState = AppState.RUNNING
            Return (True)
        End Function

        Public Overrides Function Run(r As AppRuntimeContext) As OperationResult(Of Boolean)
            currentAppState = AppState.RUNNING
            Return (True)
        End Function

        Public Overrides Function [Stop]() As OperationResult(Of Boolean)
            ' Returns to INITIAL, the starting state, since there is no separate stopped value
            ' here.
            currentAppState = AppState.INITIAL
            Return (True)
        End Function

        ''' <summary>
        ''' The topology and upgrade members accept every request and report True without changing
        ''' any state.
        ''' </summary>
        Public Overrides Function SupportsTopology(r As AppRuntimeContext) As OperationResult(Of Boolean)
            Return (True)
        End Function

        Public Overrides Function TopologyChanged(newTopology As Topology, previousTopology As Topology) As OperationResult(Of Boolean)
            Return (True)
        End Function

        Public Overrides Function Upgrade(r As AppRuntimeContext) As OperationResult(Of Boolean)
            Return (True)
        End Function

        ''' <summary>
        ''' Order matters: the tree is initialised first, then the embedded defaults are bound, then
        ''' caller overrides are rebound on top, and only then InitializeCustomizations derives
        ''' values from the result. Context and Context.AppInstance must already be set.
        ''' </summary>
        Public Overridable Sub InitializeSettings(Optional instanceOverrides As List(Of MetaStoreNodeInstance) = Nothing, Optional removeNonRootValues As Boolean = False)
            ' Initialises the tree rooted at Settings against the current context;
            ' removeNonRootValues is forwarded unchanged.
            Me.Settings.Initialize(Me.Context, Me.Settings, Nothing, removeNonRootValues)
            ' --------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim bytesDefaultInstanceOverrides = Global.SPOT.AppFramework.Extensions.ExtractResourceBytes(GetType(App).GetTypeInfo().Assembly, "SPOT.Mobile.Client.AppFramework.metastorecache.json")
            Dim defaultInstancesOverridesJson = Encoding.UTF8.GetString(bytesDefaultInstanceOverrides, 0, bytesDefaultInstanceOverrides.Length)
            Dim defaultOverrides As List(Of MetaStoreNodeInstance) = JsonConvert.DeserializeObject(Of List(Of MetaStoreNodeInstance))(defaultInstancesOverridesJson)
            ' Each default is stamped with this app's InstanceID; entries with LevelType "I" also
            ' get the running instance ID as LevelSpecifier, the same key SetOverrideIfApplicable
            ' writes under.
            For Each nodeInstance In defaultOverrides
                nodeInstance.SPApplicationID = Me.InstanceID
                If nodeInstance.LevelType = "I" Then
                    nodeInstance.LevelSpecifier = Me.Context.AppInstance.InstanceID.ToString
                End If
            Next
            ' All adjusted defaults are bound in one call, with False as the second argument.
            Me.BindMetaStoreNodeInstances(defaultOverrides, False)
            If instanceOverrides IsNot Nothing Then
                ' Entries without SPApplicationMetaStoreNodeID are skipped. Every remaining entry
                ' gets the app ID, but only entries with LevelType "I" go on to be rebound; other
                ' level types are stamped and then left as they are.
                For Each nodeInstance In instanceOverrides.Where(Function(o) o.SPApplicationMetaStoreNodeID.HasValue)
                    nodeInstance.SPApplicationID = Me.InstanceID
                    If nodeInstance.LevelType = "I" Then
                        nodeInstance.LevelSpecifier = Me.Context.AppInstance.InstanceID.ToString
                        ' Finds the target node anywhere in the tree. The override is rebound only
                        ' when the node exists and already has a NodeInstanceID to serve as
                        ' parent; for example, a node ID absent from the tree gives Nothing and
                        ' the entry is not rebound.
                        Dim mtn = Me.FindMetaStoreNode(Me.Settings, nodeInstance.SPApplicationMetaStoreNodeID.Value)
                        If mtn IsNot Nothing Then
                            If mtn.NodeInstanceID.HasValue Then
                                nodeInstance.ParentSPApplicationMetaStoreNodeInstanceID = mtn.NodeInstanceID.Value
                                Me.RebindInstance(nodeInstance, False)
                            End If
                        End If
                    End If
                Next
            End If
            ' --------------------------------------------------------------------------------------------------------------------------------------------------------
            Me.InitializeCustomizations()
        End Sub

        ''' <summary>
        ''' Depth-first pre-order search: the node itself is tested before its children and the
        ''' first match is returned, or Nothing when no node in the subtree has the target
        ''' InstanceID. Recursion depth equals the depth of the tree.
        ''' </summary>
        Private Function FindMetaStoreNode(current As MetaStoreNode, target As Guid) As MetaStoreNode
            If current.InstanceID = target Then
                Return (current)
            End If
            For Each c In current.ChildNodes
                Dim d = Me.FindMetaStoreNode(c, target)
                If d IsNot Nothing Then
                    Return (d)
                End If
            Next
            Return (Nothing)
        End Function

        ''' <summary>
        ''' Only properties left not set (Empty) take the derived value; a specified value, script
        ''' or root reference is left untouched. The value is written at instance level, keyed by
        ''' AppInstance.InstanceID as settings reads resolve that level.
        ''' </summary>
        Private Sub SetOverrideIfApplicable(Of TValue)(prop As MetaStoreProperty(Of TValue), value As TValue)
            ' The test is on Kind being PRIMITIVE; for any other kind the call leaves the property
            ' unchanged.
            If prop.MetaStoreValue.Kind = ValueKind.PRIMITIVE Then
                prop.SetValue(ValueLevel.INSTANCE, Me.Context.AppInstance.InstanceID.ToString(), value, String.Empty)
            End If
        End Sub

        ''' <summary>
        ''' Copies values from the General appearance settings into screen-specific properties. Each
        ''' source Value is read once, when this runs, so a source changed afterwards is not derived
        ''' again unless this method is called again.
        ''' </summary>
        Public Sub InitializeCustomizations()
            ' Does nothing when Settings is Nothing. DirectCast then requires the tree to be an
            ' AppSettings, which holds for the config field, and throws InvalidCastException
            ' otherwise.
            If Me.Settings IsNot Nothing Then
                Dim c = DirectCast(Me.Settings, AppSettings)
                With c.Views
                    ' ------------------------------------------------------------------------------------------------------
                    With .General.DropDownListAppearance
                        Me.SetOverrideIfApplicable(.ListItemTitleFont, c.Views.General.TableAppearance.TableEntryTitleFont.Value)
                        Me.SetOverrideIfApplicable(.ListItemTitleColor, c.Views.General.TableAppearance.TableEntryTextColor1.Value)
                        Me.SetOverrideIfApplicable(.ListItemTextFont, c.Views.General.TableAppearance.TableEntryTextFont.Value)
                        Me.SetOverrideIfApplicable(.ListItemTextColor, c.Views.General.TableAppearance.TableEntryTextColor2.Value)
                        Me.SetOverrideIfApplicable(.ListItemHintFont, c.Views.General.TableAppearance.TableEntryTextFontLight.Value)
                        Me.SetOverrideIfApplicable(.ListItemHintColor, c.Views.General.InputFieldAppearance.InputFieldHintTextColor.Value)
                        Me.SetOverrideIfApplicable(.ListItemIconColor, c.Views.General.TableAppearance.TableEntryTextColor2.Value)
                    End With
                    ' ------------------------------------------------------------------------------------------------------
                    With .Menu
                        ' Morning, afternoon and evening captions all get MenuSubtitleFont and the
                        ' label text colour, so the three greetings look alike unless set
                        ' separately.
                        Me.SetOverrideIfApplicable(.MenuCaptionFont, c.Views.General.MenuTitleFontBold.Value)
                        Me.SetOverrideIfApplicable(.MenuCaptionColor, c.Views.General.PrimaryColor.Value)
                        Me.SetOverrideIfApplicable(.GoodMorningCaptionFont, c.Views.General.MenuSubtitleFont.Value)
                        Me.SetOverrideIfApplicable(.GoodMorningCaptionColor, c.Views.General.LabelAppearance.TextColor.Value)
                        Me.SetOverrideIfApplicable(.GoodAfternoonCaptionFont, c.Views.General.MenuSubtitleFont.Value)
                        Me.SetOverrideIfApplicable(.GoodAfternoonCaptionColor, c.Views.General.LabelAppearance.TextColor.Value)
                        Me.SetOverrideIfApplicable(.GoodEveningCaptionFont, c.Views.General.MenuSubtitleFont.Value)
                        Me.SetOverrideIfApplicable(.GoodEveningCaptionColor, c.Views.General.LabelAppearance.TextColor.Value)
                        Me.SetOverrideIfApplicable(.MenuItemCaptionFont, c.Views.General.LabelAppearance.LabelFontSemibold.Value)
                        Me.SetOverrideIfApplicable(.MenuItemCaptionColor, c.Views.General.LabelAppearance.TextColor.Value)
                        Me.SetOverrideIfApplicable(.MenuItemIconColor, c.Views.General.PrimaryColor.Value)
                    End With
                    ' ------------------------------------------------------------------------------------------------------
                    With .Stores
                        ' Primary and non-primary pins take the two different table entry text
                        ' colours, so the two kinds stay distinguishable.
                        Me.SetOverrideIfApplicable(.StorePrimaryPINColor, c.Views.General.TableAppearance.TableEntryTextColor1.Value)
                        Me.SetOverrideIfApplicable(.StoreNonPrimaryPINColor, c.Views.General.TableAppearance.TableEntryTextColor2.Value)
                        Me.SetOverrideIfApplicable(.StoreHoursCaptionColor, c.Views.General.PrimaryColor.Value)
                        Me.SetOverrideIfApplicable(.HolidayScheduleCaptionColor, c.Views.General.PrimaryColor.Value)
                    End With
                    ' ------------------------------------------------------------------------------------------------------
                    With .Orders
                        ' Orders and Pricing hold the same fifteen mappings; keep both blocks in
                        ' step when one mapping changes.
                        Me.SetOverrideIfApplicable(.TabEntryFont, c.Views.General.TabAppearance.TabEntryFont.Value)
                        Me.SetOverrideIfApplicable(.TabEntryHighlightedAlpha, c.Views.General.TabAppearance.TabEntryHighlightedAlpha.Value)
                        Me.SetOverrideIfApplicable(.TabEntrySelectedForegroundColor, c.Views.General.TabAppearance.TabEntrySelectedForegroundColor.Value)
                        Me.SetOverrideIfApplicable(.TabEntrySelectedBackgroundColor, c.Views.General.TabAppearance.TabEntrySelectedBackgroundColor.Value)
                        Me.SetOverrideIfApplicable(.TabEntryStandardForegroundColor, c.Views.General.TabAppearance.TabEntryStandardForegroundColor.Value)
                        Me.SetOverrideIfApplicable(.TabEntryStandardBackgroundColor, c.Views.General.TabAppearance.TabEntryStandardBackgroundColor.Value)
                        ' Table headers pair the SecondaryColor background with
                        ' SecondaryButtonForeColor text, the same pairing used by secondary
                        ' buttons.
                        Me.SetOverrideIfApplicable(.TableHeaderBackgroundColor, c.Views.General.SecondaryColor.Value)
                        Me.SetOverrideIfApplicable(.TableHeaderFont, c.Views.General.TableAppearance.TableHeaderFontBold.Value)
                        Me.SetOverrideIfApplicable(.TableHeaderForegroundColor, c.Views.General.ButtonAppearance.SecondaryButtonForeColor.Value)
                        Me.SetOverrideIfApplicable(.TableEntrySeparatorColor1, c.Views.General.TableAppearance.TableEntrySeparatorColor1.Value)
                        Me.SetOverrideIfApplicable(.TableEntrySeparatorColor2, c.Views.General.TableAppearance.TableEntrySeparatorColor2.Value)
                        Me.SetOverrideIfApplicable(.TableEntryStandardColor, c.Views.General.LabelAppearance.TextColor.Value)
                        Me.SetOverrideIfApplicable(.TableEntryStandardFont, c.Views.General.TableAppearance.TableEntryTitleFont.Value)
                        Me.SetOverrideIfApplicable(.TableEntryHighlightedColor, c.Views.General.PrimaryColor.Value)
                        Me.SetOverrideIfApplicable(.TableEntryHighlightedFont, c.Views.General.TableAppearance.TableEntryTitleFont.Value)
                    End With
                    ' ------------------------------------------------------------------------------------------------------
                    With .Pricing
                        Me.SetOverrideIfApplicable(.TabEntryFont, c.Views.General.TabAppearance.TabEntryFont.Value)
                        Me.SetOverrideIfApplicable(.TabEntryHighlightedAlpha, c.Views.General.TabAppearance.TabEntryHighlightedAlpha.Value)
                        Me.SetOverrideIfApplicable(.TabEntrySelectedForegroundColor, c.Views.General.TabAppearance.TabEntrySelectedForegroundColor.Value)
                        Me.SetOverrideIfApplicable(.TabEntrySelectedBackgroundColor, c.Views.General.TabAppearance.TabEntrySelectedBackgroundColor.Value)
                        Me.SetOverrideIfApplicable(.TabEntryStandardForegroundColor, c.Views.General.TabAppearance.TabEntryStandardForegroundColor.Value)
                        Me.SetOverrideIfApplicable(.TabEntryStandardBackgroundColor, c.Views.General.TabAppearance.TabEntryStandardBackgroundColor.Value)
                        Me.SetOverrideIfApplicable(.TableHeaderBackgroundColor, c.Views.General.SecondaryColor.Value)
                        Me.SetOverrideIfApplicable(.TableHeaderFont, c.Views.General.TableAppearance.TableHeaderFontBold.Value)
                        Me.SetOverrideIfApplicable(.TableHeaderForegroundColor, c.Views.General.ButtonAppearance.SecondaryButtonForeColor.Value)
                        Me.SetOverrideIfApplicable(.TableEntrySeparatorColor1, c.Views.General.TableAppearance.TableEntrySeparatorColor1.Value)
                        Me.SetOverrideIfApplicable(.TableEntrySeparatorColor2, c.Views.General.TableAppearance.TableEntrySeparatorColor2.Value)
                        Me.SetOverrideIfApplicable(.TableEntryStandardColor, c.Views.General.LabelAppearance.TextColor.Value)
                        Me.SetOverrideIfApplicable(.TableEntryStandardFont, c.Views.General.TableAppearance.TableEntryTitleFont.Value)
                        Me.SetOverrideIfApplicable(.TableEntryHighlightedColor, c.Views.General.PrimaryColor.Value)
                        Me.SetOverrideIfApplicable(.TableEntryHighlightedFont, c.Views.General.TableAppearance.TableEntryTitleFont.Value)
                        ' Only Pricing has the disclaimer link, coloured like secondary button
                        ' text and set in LinkTitleFont.
                        Me.SetOverrideIfApplicable(.PricingDisclaimerLinkColor, c.Views.General.ButtonAppearance.SecondaryButtonForeColor.Value)
                        Me.SetOverrideIfApplicable(.PricingDisclaimerLinkFont, c.Views.General.LabelAppearance.LinkTitleFont.Value)
                    End With
                    ' ------------------------------------------------------------------------------------------------------
                End With
            End If
        End Sub

        ''' <summary>
        ''' Builds and initialises a TApp in a fixed order: context, settings, platform services,
        ''' platform initialisation, app hook. When platform initialisation fails, its status is
        ''' returned and the app is not.
        ''' </summary>
        Public Shared Async Function GetAppAsync(Of TApp As {App, New})(platformHandler As IAppPlatformHandler) As Task(Of OperationResult(Of TApp))
            ' TApp needs a parameterless constructor; reading its BuildInfo below loads the
            ' embedded build info.
            Dim newApp As New TApp
            ' ---------------------------------------------------------------------------------------
            Dim runtimeContext As New AppRuntimeContext
            With runtimeContext
                .App = newApp
                ' AppID is parsed from the same GUID text as this class's InstanceID, while
                ' InstanceID and CurrentVersion come from the embedded build info.
                .AppInstance = New AppInstanceInfo With {
                    .AppID = Guid.Parse("9F21FFEF-81D1-48CD-9DDE-6813E6DCD8FB"),
                    .InstanceID = newApp.BuildInfo.AppInstanceID,
                    .CurrentVersion = New Global.SPOT.AppFramework.Version(newApp.BuildInfo.Version)
                }
                ' App-level values are written under AppInstance.AppID and resolved through AppInfo.
                .AppInfo = New AppInfo With {.InstanceID = newApp.InstanceID}
                .ValueTags = New SortedDictionary(Of String, String)
                ' Maps the platform scaling factor onto the DPI values declared in ValueTagTypes:
                ' Low gives "1", Medium "2", High "3", and any other factor falls back to "2". The
                ' LANG tag below is lower-cased, so "DE" becomes "de".
                Select Case platformHandler.GetImageScalingFactor()
                    Case ImageScalingFactor.Low
                        .ValueTags("DPI") = "1"
                    Case ImageScalingFactor.Medium
                        .ValueTags("DPI") = "2"
                    Case ImageScalingFactor.High
                        .ValueTags("DPI") = "3"
                    Case Else
                        .ValueTags("DPI") = "2"
                End Select
                ' GetLanguageCode must not return Nothing, or ToLower throws.
                .ValueTags("LANG") = platformHandler.GetLanguageCode().ToLower()
            End With
            ' Context must be in place before InitializeSettings, which reads
            ' Context.AppInstance.InstanceID.
            newApp.Context = runtimeContext
            newApp.InitializeSettings()
            ' Platform services are attached only after settings are initialised, so settings
            ' initialisation cannot use them.
            newApp.PlatformHandler = platformHandler
            With platformHandler
                newApp.Logger = .GetLogger()
                newApp.Alerter = .GetAlerter()
                newApp.HTTPWebRequestFactory = .GetHTTPWebRequestFactory()
                newApp.SQLiteDBConnectionProvider = .GetSQLiteDBConnectionProvider()
                newApp.UserAgent = .GetUserAgent()
                newApp.OSDescription = .GetOSDescription()
                newApp.CountryCode = .GetCountryCode()
                ' Platform initialisation runs only after every service above has been assigned.
                Dim platformInitResult = Await .InitializeAppOnPlatformAsync()
                If platformInitResult.Status <> ResultStatus.SUCCESS Then
                    ' The platform's Status, StatusDetail and Exception are passed on; Result
                    ' stays unset, so the partly built app is not returned.
                    Return (New OperationResult(Of TApp) With {.Status = platformInitResult.Status, .StatusDetail = platformInitResult.StatusDetail, .Exception = platformInitResult.Exception})
                End If
            End With
            ' The app hook runs only once platform initialisation has succeeded.
            Await newApp.InitializeAppAsync()
            Return (newApp)
        End Function

    End Class

End Namespace
