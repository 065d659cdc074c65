' Registers or removes this executable as the opener of .z80 and .asm files under
' HKEY_CLASSES_ROOT. Each extension's default value names a ProgID key that holds the open command
' and icon. setstate(True) saves a foreign default under a backup value before claiming the
' extension. setstate(False) restores that backup, or deletes the extension key when there is
' none, and then removes both ProgIDs. getstate reports whether any extension is claimed by
' another ProgID.
Imports Microsoft.Win32

Module Filetype_Association

    'Editor Keys
    Private Const csZ80 As String = "ASM Editor Z80"
    Private Const csASM As String = "ASM Editor ASM"

    ''' <summary>
    ''' Returns False only when an extension's default value is set and names another ProgID. A
    ''' missing extension key or an empty default counts as associated, and any exception is
    ''' swallowed, which also gives True.
    ''' </summary>
    Public Function getstate() As Boolean
        Try
            Dim regKey As RegistryKey
            regKey = Registry.ClassesRoot.OpenSubKey(".z80")
            If regKey IsNot Nothing Then
                Dim sRetVal As String = regKey.GetValue("")
                If Not String.IsNullOrEmpty(sRetVal) AndAlso sRetVal <> csZ80 Then
                    regKey.Close()
                    Return False
                End If
                regKey.Close()
            End If

            regKey = Registry.ClassesRoot.OpenSubKey(".asm")
            If regKey IsNot Nothing Then
                Dim sRetVal As String = regKey.GetValue("")
                If Not String.IsNullOrEmpty(sRetVal) AndAlso sRetVal <> csASM Then
                    regKey.Close()
                    Return False
                End If
            End If

            regKey.Close()
        Catch ex As Exception

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns False when settrue or setfalse throws, for example when writing under
    ''' HKEY_CLASSES_ROOT is refused.
    ''' </summary>
    Public Function setstate(ByVal bState As Boolean) As Boolean
        Try
            If bState Then
                settrue()

            Else
                setfalse()
            End If

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub settrue()
        Dim regKey As RegistryKey
        Dim sRetVal As String

        'Make ASM Editor executable default for reading .z80 and .asm files
        'Note: setvalue("",...) is anomalous.  It is in fact the DEFAULT VALUE.

        regKey = Registry.ClassesRoot
        'Open HKEY_CLASSES_ROOT for writing
        regKey = regKey.CreateSubKey(".z80")
        ' CreateSubKey opens the key or creates it. The old default is backed up only when it is
        ' non-empty and differs from this ProgID, so a second run cannot overwrite the backup with
        ' the editor's own name.
        sRetVal = regKey.GetValue("")
        If Not String.IsNullOrEmpty(sRetVal) AndAlso sRetVal <> csZ80 Then regKey.SetValue("ASM Editor Z80_Back", sRetVal)
        regKey.SetValue("", csZ80)

        regKey = Registry.ClassesRoot
        'Open HKEY_CLASSES_ROOT for writing
        regKey = regKey.CreateSubKey(csZ80)
        regKey.SetValue("", "Z80 File")
        regKey = regKey.CreateSubKey("shell")
        regKey = regKey.CreateSubKey("open")
        regKey = regKey.CreateSubKey("command")
        ' %1 is replaced by the opened file's path: "exe" "%1".
        regKey.SetValue("", """" & Application.ExecutablePath & """ ""%1""")

        ' The ProgID is reopened from the root because regKey now points at the command subkey. A
        ' DefaultIcon value holding a bare executable path makes the shell use that file's first
        ' icon.
        regKey = Registry.ClassesRoot.OpenSubKey(csZ80, RegistryKeyPermissionCheck.ReadWriteSubTree)
        regKey = regKey.CreateSubKey("DefaultIcon")
        regKey.SetValue("", Application.ExecutablePath)


        regKey = Registry.ClassesRoot
        'Open HKEY_CLASSES_ROOT for writing
        regKey = regKey.CreateSubKey(".asm")
        sRetVal = regKey.GetValue("")
        If Not String.IsNullOrEmpty(sRetVal) AndAlso sRetVal <> csASM Then regKey.SetValue("ASM Editor ASM_Back", sRetVal)
        regKey.SetValue("", csASM)

        regKey = Registry.ClassesRoot
        'Open HKEY_CLASSES_ROOT for writing
        regKey = regKey.CreateSubKey(csASM)
        regKey.SetValue("", "ASM File")
        regKey = regKey.CreateSubKey("shell")
        regKey = regKey.CreateSubKey("open")
        regKey = regKey.CreateSubKey("command")
        regKey.SetValue("", """" & Application.ExecutablePath & """ ""%1""")

        regKey = Registry.ClassesRoot
        regKey = regKey.OpenSubKey(csASM, RegistryKeyPermissionCheck.ReadWriteSubTree)
        regKey = regKey.CreateSubKey("DefaultIcon")
        regKey.SetValue("", Application.ExecutablePath)

        regKey.Close()
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a missing key or value does not stop the rest of the restore.
    ''' Refused registry access is passed on, so that setstate returns False.
    ''' </summary>
    Private Sub setfalse()
        Dim regKey As RegistryKey
        Dim sRetVal As String

        'Restore backup of file extension associations...
        Try
            ' If .z80 is missing, regKey is Nothing and the next call throws, which the filtered
            ' Catch swallows. The default is restored only while it still names this ProgID, so a
            ' later claim by another program stays in place.
            regKey = Registry.ClassesRoot.OpenSubKey(".z80", RegistryKeyPermissionCheck.ReadWriteSubTree)
            sRetVal = regKey.GetValue("ASM Editor Z80_Back")
            If CStr(regKey.GetValue("")) = csZ80 Then
                If Not String.IsNullOrEmpty(sRetVal) Then
                    regKey.SetValue("", sRetVal)
                Else
                    ' With no backup, the whole extension key is removed, and the GoTo skips
                    ' DeleteValue on a key that no longer exists.
                    Registry.ClassesRoot.DeleteSubKeyTree(".z80")
                    GoTo Jump
                End If
            End If
            ' Throws when no backup was stored, and the Catch ignores that.
            regKey.DeleteValue("ASM Editor Z80_Back")
        Catch ex As Exception When Not refused(ex)
        End Try
Jump:

        Try
            Registry.ClassesRoot.DeleteSubKeyTree(csZ80)
        Catch ex As Exception When Not refused(ex)
        End Try
        'Restore backup of file extension associations...
        Try
            regKey = Registry.ClassesRoot.OpenSubKey(".asm", RegistryKeyPermissionCheck.ReadWriteSubTree)
            sRetVal = regKey.GetValue("ASM Editor ASM_Back")
            If CStr(regKey.GetValue("")) = csASM Then
                If Not String.IsNullOrEmpty(sRetVal) Then
                    regKey.SetValue("", sRetVal)
                Else
                    regKey = Registry.ClassesRoot
                    regKey.DeleteSubKeyTree(".asm")
                    GoTo Jump2
                End If
            End If
            regKey.DeleteValue("ASM Editor ASM_Back")
        Catch ex As Exception When Not refused(ex)
        End Try
Jump2:
        Try
            Registry.ClassesRoot.DeleteSubKeyTree(csASM)
        Catch ex As Exception When Not refused(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Only these access errors get past the Catch filters in setfalse and reach setstate.
    ''' </summary>
    Private Function refused(ByVal ex As Exception) As Boolean
        Return TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is Security.SecurityException
    End Function

End Module
