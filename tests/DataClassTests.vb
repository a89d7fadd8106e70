Imports System.Data.SqlClient

''' <summary>
''' The data classes against the SQL Server stand-in, called as the forms and the sync call them.
''' </summary>
Public Class DataClassTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so UseStandIn runs before every test
    ''' method here.
    ''' </summary>
    Public Sub New()
        UseStandIn()
    End Sub

    <Fact>
    Public Sub LocationInsertReadUpdateDelete()
        ' The "N" form gives 32 hex digits without hyphens, so the name is unique to this run.
        ' That lets the description filter further down find exactly one row with Assert.Single,
        ' even when other tests leave rows in the same table.
        Dim strName As String = "Loc " & Guid.NewGuid().ToString("N")
        ' The stamp carries 123 ms. It is read back and compared within a 4 ms tolerance, not
        ' exactly, so a column type that rounds fractional seconds still passes.
        Dim dtStamp As New Date(2026, 3, 4, 5, 6, 7, 123)
        ' This overload generates the ID and returns it. The overload on the next line takes a
        ' given ID and a Nothing stamp, which is expected back as DBNull.
        Dim guidGenerated As Guid = clsDBLocation.Insert(strName, dtStamp)
        Dim guidGiven As Guid = Guid.NewGuid()
        clsDBLocation.Insert(guidGiven, strName & " B", Nothing)

        Dim drRow As DataRow = clsDBLocation.GetDataRow(New SqlParameter("@LocationID", guidGenerated))
        Assert.Equal(strName, drRow("LocationDescription"))
        Assert.Equal(guidGenerated, drRow("LocationID"))
        Assert.Equal(dtStamp, CDate(drRow("ModifiedUTCTime")), TimeSpan.FromMilliseconds(4))
        Assert.Equal(DBNull.Value, clsDBLocation.GetDataTable(New SqlParameter("@LocationID", guidGiven)).Rows(0)("ModifiedUTCTime"))
        Assert.True(clsDBLocation.GetDataTable().Rows.Count >= 2)
        Assert.True(clsDBLocation.GetDataSet().Tables(0).Rows.Count >= 2)
        Assert.Single(clsDBLocation.GetDataSet(New SqlParameter("@LocationDescription", strName)).Tables(0).Rows)
        Assert.NotNull(clsDBLocation.GetDataRow())

        ' The full form writes every column; the ParamArray form rereads the row and changes only
        ' the columns it names, both through SqlCommandBuilder.
        clsDBLocation.Update(guidGenerated, strName & " moved", dtStamp.AddDays(1))
        ' Only LocationDescription is named here, so ModifiedUTCTime stays DBNull from the insert;
        ' the assertions below check both columns.
        clsDBLocation.Update(guidGiven, New SqlParameter("@LocationDescription", strName & " renamed"))
        Assert.Equal(strName & " moved", clsDBLocation.GetDataRow(New SqlParameter("@LocationID", guidGenerated))("LocationDescription"))
        Dim drGiven As DataRow = clsDBLocation.GetDataRow(New SqlParameter("@LocationID", guidGiven))
        Assert.Equal(strName & " renamed", drGiven("LocationDescription"))
        Assert.Equal(DBNull.Value, drGiven("ModifiedUTCTime"))

        clsDBLocation.Delete(guidGenerated)
        clsDBLocation.Delete(guidGiven)
        ' On no match, GetDataRow gives Nothing while GetDataTable gives a table with no rows, so
        ' each form is checked its own way.
        Assert.Null(clsDBLocation.GetDataRow(New SqlParameter("@LocationID", guidGenerated)))
        Assert.Empty(clsDBLocation.GetDataTable(New SqlParameter("@LocationID", guidGiven)).Rows)
    End Sub

    <Fact>
    Public Sub MissingRowOrServerErrorGivesApplicationException()
        ' A random ID matches no row, so Update reports "Record not found" rather than doing
        ' nothing.
        Dim exMissing As ApplicationException = Assert.Throws(Of ApplicationException)(Sub() clsDBDescription.Update(Guid.NewGuid(), "none", Date.UtcNow))
        Assert.Contains("Record not found", exMissing.Message)
        ' The ParamArray form fails the same way when its row reread finds nothing.
        Assert.Throws(Of ApplicationException)(Sub() clsDBItem.Update(Guid.NewGuid(), New SqlParameter("@ItemSize", "1")))

        Dim guidID As Guid = Guid.NewGuid()
        clsDBLocation.Insert(guidID, "twice", Date.UtcNow)
        ' The second insert repeats the primary key. The server's SqlException is wrapped as the
        ' InnerException of an ApplicationException rather than passed up bare.
        Dim exDuplicate As ApplicationException = Assert.Throws(Of ApplicationException)(Sub() clsDBLocation.Insert(guidID, "twice", Date.UtcNow))
        Assert.IsType(Of SqlException)(exDuplicate.InnerException)
        clsDBLocation.Delete(guidID)
    End Sub

    <Fact>
    Public Sub ItemSavedAsTheItemDialogSavesIt()
        Dim strBarcode As String = "BC-" & Guid.NewGuid().ToString("N")
        Dim guidLocation As Guid = clsDBLocation.Insert("Item loc", Date.UtcNow)
        Dim guidDescription As Guid = clsDBDescription.Insert("Item desc", Date.UtcNow)
        ' The barcode built above is unique, and it is the filter used to find the row again. The
        ' location and description IDs come from the rows just inserted.
        Dim guidItem As Guid = clsDBItem.Insert("1", "2", "4", "2T", guidLocation, "C12", "Green", True, False, "JD", strBarcode, "SN1", Now.ToString(), guidDescription, "", "", Date.UtcNow)

        Dim dt As DataTable = clsDBItem.GetDataTable(New SqlParameter("@ItemBarcode", strBarcode))
        Assert.Equal(guidItem, dt.Rows(0)("ItemID"))
        ' A Boolean True is expected, not 1, so the flag column is read back as a bit column typed
        ' Boolean.
        Assert.Equal(True, dt.Rows(0)("ItemisRepaired"))
        Assert.Equal(guidDescription, dt.Rows(0)("ItemDescriptionID"))

        ' Three columns are changed. ItemInitials is checked afterwards to show that the columns
        ' not named keep their inserted values.
        clsDBItem.Update(guidItem, New SqlParameter("@ItemisOutOfService", True), New SqlParameter("@ItemLastScanned", Now.ToString()), New SqlParameter("@ItemCertFileName", "Item desc\2T\C12.jpg"))
        Dim ds As DataSet = clsDBItem.GetDataSet(New SqlParameter("@ItemID", guidItem))
        Assert.Equal(True, ds.Tables(0).Rows(0)("ItemisOutOfService"))
        Assert.Equal("Item desc\2T\C12.jpg", ds.Tables(0).Rows(0)("ItemCertFileName"))
        Assert.Equal("JD", ds.Tables(0).Rows(0)("ItemInitials"))

        clsDBItem.Delete(guidItem)
        Assert.Empty(clsDBItem.GetDataTable(New SqlParameter("@ItemID", guidItem)).Rows)
    End Sub

End Class
