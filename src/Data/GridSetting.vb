Namespace Passwordstate

    ''' <summary>
    ''' A grid's page size, saved per user, grid and screen resolution: "0" for no paging, else
    ''' the number of rows a page.
    ''' </summary>
    Public Class GridSetting

        ''' <summary>
        ''' Looks up the saved page size for the session's user, this grid and the resolution as
        ''' text, then applies it; with no saved row the grid keeps the paging it already has.
        ''' </summary>
        Public Shared Sub LoadGridSettings(ByVal GridName As String, ByVal ScreenResolution As Object, ByVal Grid As Telerik.Web.UI.RadGrid)
            Dim table As DataTable = Common.QueryDatabase("SELECT SettingValue FROM GridSettings WHERE UserName = @p0 AND GridName = @p1 AND ScreenResolution = @p2",
                                                          HttpContext.Current.Session("UserName"), GridName, Convert.ToString(ScreenResolution))
            If table.Rows.Count = 0 Then Return
            Dim pageSize As Integer = table.Rows(0)(0)
            ' A saved "0" turns paging off and leaves PageSize as it was; a saved "25" turns
            ' paging on with 25 rows a page.
            Grid.AllowPaging = pageSize <> 0
            If pageSize <> 0 Then Grid.PageSize = pageSize
        End Sub

        Public Shared Sub SaveGridSettings(ByVal GridName As String, ByVal ScreenResolution As Object, ByVal Grid As Telerik.Web.UI.RadGrid, ByVal Value As String)
            ' ON CONFLICT needs a unique index or constraint on exactly these three columns, so
            ' each user, grid and resolution keeps one row that a later save overwrites.
            Common.QueryDatabase("INSERT INTO GridSettings (UserName, GridName, ScreenResolution, SettingValue) VALUES (@p0, @p1, @p2, @p3) " &
                                 "ON CONFLICT (UserName, GridName, ScreenResolution) DO UPDATE SET SettingValue = EXCLUDED.SettingValue",
                                 HttpContext.Current.Session("UserName"), GridName, Convert.ToString(ScreenResolution), Value)
        End Sub

    End Class

End Namespace
