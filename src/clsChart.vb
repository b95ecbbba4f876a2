''' <summary>
''' Loads the point-of-interest rows for one voyage from a SQL Server CE database into the caller's
''' DataSet, under the table name "POI". It joins each POI to its leg so that rows can be filtered
''' by the leg's VoyageID. Success comes back as the return value. On an exception it shows a
''' message box, and for two specific errors it also raises the caller's startup-fatal flag. The
''' connection, command and adapter are created for each call, and the Finally block releases them
''' whatever the outcome.
''' </summary>
Public Class clsChart

    Friend Function ReadPOIs(ByRef dsList As DataSet, ByVal sCurrentSelectVoyageID As String, ByRef bIsFatalErrorWhenStarting As Boolean) As Boolean
        'returns TRUE when POI data can be loaded

        Dim cmdCommand As System.Data.SqlServerCe.SqlCeCommand
        Dim cnDatabase As New System.Data.SqlServerCe.SqlCeConnection
        cmdCommand = New System.Data.SqlServerCe.SqlCeCommand()
        Dim adapter As New System.Data.SqlServerCe.SqlCeDataAdapter()

        ReadPOIs = True
        Try

            cnDatabase.ConnectionString = gsConnectionString
            cmdCommand.CommandType = CommandType.Text
            cmdCommand.CommandText = "SELECT Type, Name, Latitude, Longitude, Depth, Racon, Light, Range, Orientation, LegID, tbl_POI.ID, tbl_LEGS.VoyageID FROM tbl_POI INNER JOIN tbl_LEGS ON tbl_POI.LegID = tbl_LEGS.ID WHERE VoyageID = @VoyageID ORDER BY Type, Name;"
            ' A Nothing voyage ID is passed as an empty string, so the parameter always has a
            ' value.
            cmdCommand.Parameters.AddWithValue("@VoyageID", If(sCurrentSelectVoyageID, String.Empty))
            cmdCommand.Connection = cnDatabase
            adapter.SelectCommand = cmdCommand
            ' Fill opens and closes the connection by itself and adds rows to the "POI" table,
            ' creating it if absent.
            adapter.Fill(dsList, "POI")

            ' A query that runs but finds no rows returns False, with no message and no change to
            ' the fatal flag.
            ReadPOIs = dsList.Tables("POI").Rows.Count > 0

        Catch ex As Exception
            ' Only these two message matches set bIsFatalErrorWhenStarting; any other error shows
            ' the generic warning and leaves the flag unchanged.
            If ex.Message.Contains("Access to the database file is not allowed") Then
                MessageBox.Show("The program cannot access the database file at " & gsDBPath & vbCrLf & vbCrLf & _
                                "Please make sure that the file is not read-only." & vbCrLf & "Note that this e-book IS NOT ABLE to run from a CD. It needs to be installed on your PC.", _
                                "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' The function only sets this flag and never clears it, so the caller decides how
                ' to react.
                bIsFatalErrorWhenStarting = True
            ElseIf ex.Message.Contains("The path is not valid") Then
                MessageBox.Show("The program cannot find the database file at " & gsDBPath & vbCrLf & vbCrLf & _
                                "Please make sure that the software has been setup properly." & vbCrLf & "It needs to be installed on your PC from the CD coming with the book.", _
                                "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                bIsFatalErrorWhenStarting = True
            Else
                MessageBox.Show("Error reading database of POIs for chart display due to: " & vbCrLf & ex.Message, _
                                            "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            ReadPOIs = False

        Finally
            adapter.Dispose()
            ' Closing here also covers an exception thrown while the connection is open.
            cnDatabase.Close()
            cnDatabase.Dispose()
            adapter = Nothing
            cmdCommand = Nothing
            cnDatabase = Nothing
        End Try

    End Function

End Class
