Imports Dalteno.SQLDesigner.Engine.Common

Public Class DefaultSetup

    ''' <summary>
    ''' Overwrites the four connection settings on every call, and each SetSetting call saves
    ''' the file. It returns True even when the copies below fail.
    ''' </summary>
    Public Shared Function SetupAppDefaultValues(ByVal Parent As fSample) As Boolean
        'get the application setting path, filename will remain Settings.xml for this app
        Parent.DataDir = System.IO.Path.GetDirectoryName(Application.LocalUserAppDataPath)
        Parent.cas.SetSetting("DataDirectory", Parent.DataDir)
        Parent.DBName = "WestWind2000.mdb"
        Parent.cas.SetSetting("DatabaseName", Parent.DBName)
        Parent.DBType = DatabaseEngineTypes.MSAccessDatabase
        ' The enum is stored as its integer text, so reading it back needs a conversion to the
        ' number.
        Parent.cas.SetSetting("DatabaseType", Convert.ToString(Convert.ToInt32(Parent.DBType)))

        ' For example, DataDir "D:\App" gives "Data Source=D:\App\WestWind2000.mdb" between
        ' the provider and login parts.
        Parent.ConnStr = String.Concat("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=", _
                                System.IO.Path.Combine(Parent.DataDir, Parent.DBName), _
                                ";User Id=admin;Password=;")
        Parent.cas.SetSetting("ConnectionString", Parent.ConnStr)

        RevertSQLDesignerGlobalSettings(Parent)

        Return True

    End Function

    Public Shared Sub RevertSQLDesignerGlobalSettings(ByVal Parent As fSample)
        'try to copy the local example global settings file to the global directory if it exists
        Try
            ' Without the bundled file next to the executable, neither the global settings nor
            ' the sample data are copied.
            If System.IO.File.Exists(System.IO.Path.Combine( _
                    System.IO.Path.GetDirectoryName(Application.ExecutablePath), "SQLDesigner.gxml")) Then
                ' Only asks when a global copy already exists, so a first run copies silently.
                ' Button2 makes No the default answer.
                If System.IO.File.Exists(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath), "SQLDesigner.gxml")) Then
                    Select Case MessageBox.Show("Do you wish to revert All SQL Designer Settings to their default values ?", _
                        "Revert SQL Designer Global Settings", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                        Case Is <> DialogResult.Yes
                            Exit Sub
                    End Select
                End If

                ' The attributes are reset because a copied file can keep a read-only flag,
                ' which would block later overwrites.
                System.IO.File.Copy(System.IO.Path.Combine( _
                    System.IO.Path.GetDirectoryName(Application.ExecutablePath), "SQLDesigner.gxml"), _
                    System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath), _
                    "SQLDesigner.gxml"), True)
                'set file atributes to normal
                System.IO.File.SetAttributes(System.IO.Path.Combine( _
                System.IO.Path.GetDirectoryName(Application.CommonAppDataPath), _
                "SQLDesigner.gxml"), System.IO.FileAttributes.Normal)

                ' Shows its own messages and returns False rather than raising into the catch
                ' below.
                CopyDataToDir(Parent.DataDir)
            End If
        Catch ex As Exception
            'cannot copy settings file to Global AppData directory
            MessageBox.Show(String.Format("Error copying global settings to the directory '{0}'. Please check that this directory is accessable and writable.{1}", _
                System.IO.Path.GetDirectoryName(Application.CommonAppDataPath), vbNewLine & ex.Message), _
                "Error Copying Global Settings File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the example SQL Designer data files used by this sample into the designated
    ''' data directory
    ''' </summary>
    ''' <param name="DestDir">Directory to copy data files to</param>
    ''' <returns>Boolean indicating success or failure.</returns>
    Public Shared Function CopyDataToDir(ByVal DestDir As String) As Boolean
        'This app and data should be in a sub-directory or sub-sub-directory under the main SQLDesigner
        'directory. Try to find the data directoy

        Dim ApplDir As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
        ' Walks up through the parent folders until one holds a "Data" subfolder. For example,
        ' from bin it checks bin\Data, then the parent's Data. It stops at a three-character
        ' drive root such as "C:\", so a root-level Data folder is never used.
        While Not System.IO.Directory.Exists(System.IO.Path.Combine(ApplDir, "Data")) AndAlso ApplDir.Length > 3
            ApplDir = System.IO.Path.GetDirectoryName(ApplDir)
        End While
        If ApplDir.Length > 3 Then
            'data dir found, copy all files to the DestDir
            ApplDir &= "\Data"
            Try
                Dim dirInfo As New System.IO.DirectoryInfo(ApplDir)
                ' Only top-level files are copied; subfolders are ignored.
                Dim Files() As System.IO.FileInfo = dirInfo.GetFiles()

                For Each aFileInfo As System.IO.FileInfo In Files
                    ' If one copy fails, the files already copied stay in place and the result
                    ' is False.
                    System.IO.File.Copy(aFileInfo.FullName, _
                        System.IO.Path.Combine(DestDir, System.IO.Path.GetFileName(aFileInfo.FullName)), _
                        True)
                    System.IO.File.SetAttributes(System.IO.Path.Combine(DestDir, _
                        System.IO.Path.GetFileName(aFileInfo.FullName)), System.IO.FileAttributes.Normal)
                Next
                Return True
            Catch ex As Exception
                MessageBox.Show("The SQL Designer Sample Data could not be copied to the Sample Data Directory. Sample data will not be available.", _
                    "Sample Data Not Copied", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End Try

        Else
            'data dir not found
            MessageBox.Show("The SQL Designer Sample Data Directory could not be found. Sample data will not be available.", "Sample Data Directory Not Found", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
    End Function
End Class
