''' <summary>
''' A fresh SymerenDatabase.mdb (the SQLite file the OleDb stand-in opens) made from the schema
''' shipped with the program, with the program's shared connection pointed at it.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "symeren-db-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ShippedSchema.CreateDatabase(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DeleteFolders(Folder)
    End Sub
End Class
