Namespace Passwordstate

    Public Class License

        ''' <summary>
        ''' True only when the remote-site licences held exceed the sites already defined.
        ''' </summary>
        Public Shared Function CheckRemoteSitesLicenseCount() As Boolean
            Return Common.QueryDatabase("SELECT (SELECT COALESCE(SUM(Quantity), 0) FROM Licenses WHERE LicenseType = @p0) > (SELECT COUNT(*) FROM SiteLocations)", "RemoteSites").Rows(0)(0)
        End Function

    End Class

End Namespace
