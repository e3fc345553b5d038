Namespace Passwordstate

    ''' <summary>The page size that each user saved for a grid at a screen resolution; 0 means all rows.</summary>
    Public Class GridSetting

        Public Shared Sub SaveGridSettings(gridName As String, screenResolution As String, grid As RadGrid, pageSize As Integer)
            ' pageSize is @p0, and only the INSERT uses it. Deleting before inserting keeps at
            ' most one row for each user, grid and resolution. Appending "" turns a Nothing
            ' resolution into "", so it matches the key that LoadGridSettings builds.
            Query("DELETE FROM GridSettings WHERE UserID = @p1 AND GridName = @p2 AND ScreenResolution = @p3;
                   INSERT INTO GridSettings (PageSize, UserID, GridName, ScreenResolution) VALUES (@p0, @p1, @p2, @p3)",
                  pageSize, CStr(HttpContext.Current.Session("UserID")), gridName, screenResolution & "")
        End Sub

        Public Shared Sub LoadGridSettings(gridName As String, screenResolution As String, grid As RadGrid)
            Dim settings = Query("SELECT PageSize FROM GridSettings WHERE UserID = @p0 AND GridName = @p1 AND ScreenResolution = @p2",
                                 CStr(HttpContext.Current.Session("UserID")), gridName, screenResolution & "")
            ' When nothing is saved, the paging set in the grid's markup stays as it is.
            If settings.Rows.Count = 0 Then Return
            Dim pageSize = CInt(settings.Rows(0)("PageSize"))
            ' A saved 0 turns paging off, so every row shows. A saved 20 turns paging on with
            ' PageSize 20. PageSize is only assigned when the value is nonzero.
            grid.AllowPaging = pageSize <> 0
            If pageSize <> 0 Then grid.PageSize = pageSize
        End Sub

    End Class

End Namespace
