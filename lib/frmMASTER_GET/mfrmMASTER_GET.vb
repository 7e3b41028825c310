Namespace frmMASTER_GET

    ''' <summary>Master look-up form; the program only hands it the connection, no job opens it.</summary>
    Public Class mfrmMASTER_GET
        Inherits Form

        Public mcnnMate As OracleConnection
    End Class

End Namespace
