' Lets the platform decide how a SQLite.SQLiteConnection is created and handed to callers.
Namespace SPOT.Mobile.Client.AppFramework
Public Interface ISQLiteConnectionProvider
    Function GetConnection() As SQLite.SQLiteConnection
End Interface
End Namespace
