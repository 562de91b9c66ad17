Namespace BackOfficeClass.Configuration

    Public Class CStaffRole

        ''' <summary>
        ''' The texts of ParamID in LangID, in TextParamID order, in the column TextParamValue.
        ''' </summary>
        Public Function FrameMenu(ByVal ParamID As Integer, ByVal StaffRole As Integer, ByVal LangID As Integer, ByVal StaffID As Integer, ByVal ObjCnn As MySqlConnection) As DataTable
            Dim dt As New DataTable
            ' ParamID and LangID are bound as parameters. Ordering by TextParamID keeps each text
            ' at a fixed row index.
            Using cmd As New MySqlCommand("SELECT TextParamValue FROM TextParam WHERE ParamID = @ParamID AND LangID = @LangID ORDER BY TextParamID", ObjCnn)
                cmd.Parameters.AddWithValue("@ParamID", ParamID)
                cmd.Parameters.AddWithValue("@LangID", LangID)
                Using adapter As New MySqlDataAdapter(cmd)
                    ' Fill opens ObjCnn if it is closed and then closes it again. If nothing
                    ' matches, the result is an empty table with one column.
                    adapter.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

    End Class

End Namespace
