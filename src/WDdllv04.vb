Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports System
Imports System.Math
Imports Autodesk.AutoCAD.Windows.Data
Imports System.IO.Compression
Imports System.Security.Cryptography

''' <summary>
''' Per-user settings kept as string values under HKCU\Software\SolvoZa\Settings. Every getter and
''' spremi_postavke use the same subkey path and value names, so a rename must change both the
''' getter and the matching SetValue line.
''' </summary>
Public Class WDdllv04
    ''' <summary>
    ''' Always returns "111".
    ''' </summary>
    Public Shared Function proba() As String
        On Error Resume Next
        Dim vr As String = "111"
        proba = vr
    End Function
    ''' <summary>
    ''' Returns the stored text unparsed, and callers convert it. A missing or whitespace-only value
    ''' is replaced by the default and written back, so later reads find it stored.
    ''' </summary>
    Public Shared Function postavka_TEKST_VEL_TEKSTA() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            ' CreateSubKey opens the key or creates it, so the first read on a fresh profile also
            ' creates the subkey.
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("TEKST_VEL_TEKSTA", ""))

            ' AKO nije postavljeno postavi na default "1"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "1"
                ' Writing the default here persists it even if the user never saves settings.
                key.SetValue("TEKST_VEL_TEKSTA", postojeci)
            End If

            postavka_TEKST_VEL_TEKSTA = postojeci
            End Using
        Catch ex As System.Exception
            ' Any registry failure, such as denied access, yields the same default as an empty
            ' value, and nothing is written.
            postavka_TEKST_VEL_TEKSTA = "1"
        End Try

    End Function
    ''' <summary>
    ''' Same pattern as postavka_TEKST_VEL_TEKSTA. It is saved from a Double parameter.
    ''' </summary>
    Public Shared Function postavka_TEKST_SIRINA_TEKSTA() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("TEKST_SIRINA_TEKSTA", ""))

            ' AKO nije postavljeno postavi na default "0.6"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "0.6"
                key.SetValue("TEKST_SIRINA_TEKSTA", postojeci)
            End If

            postavka_TEKST_SIRINA_TEKSTA = postojeci
            End Using
        Catch ex As System.Exception
            postavka_TEKST_SIRINA_TEKSTA = "0.6"
        End Try

    End Function
    Public Shared Function postavka_TEKST_MIN_DULJINA() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("TEKST_MIN_DULJINA", ""))

            ' AKO nije postavljeno postavi na default "0.7"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "0.7"
                key.SetValue("TEKST_MIN_DULJINA", postojeci)
            End If

            postavka_TEKST_MIN_DULJINA = postojeci
            End Using
        Catch ex As System.Exception
            postavka_TEKST_MIN_DULJINA = "0.7"
        End Try

    End Function
    ''' <summary>
    ''' Same pattern. SAN, TEH and HID profiles each have their own value and default (20, 20, 50).
    ''' </summary>
    Public Shared Function postavka_SAN_CUR_PROFIL() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("SAN_CUR_PROFIL", ""))

            ' AKO nije postavljeno postavi na default "20"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "20"
                key.SetValue("SAN_CUR_PROFIL", postojeci)
            End If

            postavka_SAN_CUR_PROFIL = postojeci
            End Using
        Catch ex As System.Exception
            postavka_SAN_CUR_PROFIL = "20"
        End Try

    End Function
    Public Shared Function postavka_TEH_CUR_PROFIL() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("TEH_CUR_PROFIL", ""))

            ' AKO nije postavljeno postavi na default "20"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "20"
                key.SetValue("TEH_CUR_PROFIL", postojeci)
            End If

            postavka_TEH_CUR_PROFIL = postojeci
            End Using
        Catch ex As System.Exception
            postavka_TEH_CUR_PROFIL = "20"
        End Try

    End Function
    Public Shared Function postavka_HID_CUR_PROFIL() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("HID_CUR_PROFIL", ""))

            ' AKO nije postavljeno postavi na default "50"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "50"
                key.SetValue("HID_CUR_PROFIL", postojeci)
            End If

            postavka_HID_CUR_PROFIL = postojeci
            End Using
        Catch ex As System.Exception
            postavka_HID_CUR_PROFIL = "50"
        End Try

    End Function
    ''' <summary>
    ''' Suffix values are saved as passed, not through CStr, so their text is stored exactly.
    ''' </summary>
    Public Shared Function postavka_CIJEV_SUFIKS_PROFILA_SAN() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("CIJEV_SUFIKS_PROFILA_SAN", ""))

            ' AKO nije postavljeno postavi na default "d"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "d"
                key.SetValue("CIJEV_SUFIKS_PROFILA_SAN", postojeci)
            End If

            postavka_CIJEV_SUFIKS_PROFILA_SAN = postojeci
            End Using
        Catch ex As System.Exception
            postavka_CIJEV_SUFIKS_PROFILA_SAN = "d"
        End Try

    End Function
    Public Shared Function postavka_CIJEV_SUFIKS_PROFILA_TEH() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("CIJEV_SUFIKS_PROFILA_TEH", ""))

            ' AKO nije postavljeno postavi na default "d"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "d"
                key.SetValue("CIJEV_SUFIKS_PROFILA_TEH", postojeci)
            End If

            postavka_CIJEV_SUFIKS_PROFILA_TEH = postojeci
            End Using
        Catch ex As System.Exception
            postavka_CIJEV_SUFIKS_PROFILA_TEH = "d"
        End Try

    End Function
    Public Shared Function postavka_CIJEV_SUFIKS_PROFILA_HID() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("CIJEV_SUFIKS_PROFILA_HID", ""))

            ' AKO nije postavljeno postavi na default "%%c"
            If String.IsNullOrWhiteSpace(postojeci) Then
                ' "%%c" is the AutoCAD text control code for the diameter symbol.
                postojeci = "%%c"
                key.SetValue("CIJEV_SUFIKS_PROFILA_HID", postojeci)
            End If

            postavka_CIJEV_SUFIKS_PROFILA_HID = postojeci
            End Using
        Catch ex As System.Exception
            postavka_CIJEV_SUFIKS_PROFILA_HID = "%%c"
        End Try

    End Function
    ''' <summary>
    ''' The _SHEMA values are a separate set from the plain TEKST_ ones, with their own defaults.
    ''' </summary>
    Public Shared Function postavka_TEKST_VEL_TEKSTA_SHEMA() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("TEKST_VEL_TEKSTA_SHEMA", ""))

            ' AKO nije postavljeno postavi na default "0.5"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "0.5"
                key.SetValue("TEKST_VEL_TEKSTA_SHEMA", postojeci)
            End If

            postavka_TEKST_VEL_TEKSTA_SHEMA = postojeci
            End Using
        Catch ex As System.Exception
            postavka_TEKST_VEL_TEKSTA_SHEMA = "0.5"
        End Try

    End Function
    Public Shared Function postavka_TEKST_SIRINA_TEKSTA_SHEMA() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("TEKST_SIRINA_TEKSTA_SHEMA", ""))

            ' AKO nije postavljeno postavi na default "0.6"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "0.6"
                key.SetValue("TEKST_SIRINA_TEKSTA_SHEMA", postojeci)
            End If

            postavka_TEKST_SIRINA_TEKSTA_SHEMA = postojeci
            End Using
        Catch ex As System.Exception
            postavka_TEKST_SIRINA_TEKSTA_SHEMA = "0.6"
        End Try

    End Function
    Public Shared Function postavka_TEKST_MIN_DULJINA_SHEMA() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("TEKST_MIN_DULJINA_SHEMA", ""))

            ' AKO nije postavljeno postavi na default "0.4"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "0.4"
                key.SetValue("TEKST_MIN_DULJINA_SHEMA", postojeci)
            End If

            postavka_TEKST_MIN_DULJINA_SHEMA = postojeci
            End Using
        Catch ex As System.Exception
            postavka_TEKST_MIN_DULJINA_SHEMA = "0.4"
        End Try

    End Function
    ''' <summary>
    ''' Stored as text even though spremi_postavke takes it as an Integer.
    ''' </summary>
    Public Shared Function postavka_INT_GASI_LEJERE() As String
        Try
            ' otvori/dobavi potključ isto kao kod Save
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")

            ' učitaj vrijednost (string)
            Dim postojeci As String = CStr(key.GetValue("INT_GASI_LEJERE", ""))

            ' AKO nije postavljeno postavi na default "1"
            If String.IsNullOrWhiteSpace(postojeci) Then
                postojeci = "1"
                key.SetValue("INT_GASI_LEJERE", postojeci)
            End If

            postavka_INT_GASI_LEJERE = postojeci
            End Using
        Catch ex As System.Exception
            postavka_INT_GASI_LEJERE = "1"
        End Try

    End Function
    ''' <summary>
    ''' Writes all thirteen values in one pass. Returns False if any write throws. Values written
    ''' before the failure stay written, so the stored set can end up partly updated.
    ''' </summary>
    Public Shared Function spremi_postavke(TEKST_VEL_TEKSTA As Double, TEKST_SIRINA_TEKSTA As Double, TEKST_MIN_DULJINA As Double, SAN_CUR_PROFIL As Double,
                                    TEH_CUR_PROFIL As Double, HID_CUR_PROFIL As Double, CIJEV_SUFIKS_PROFILA_SAN As String,
                                    CIJEV_SUFIKS_PROFILA_TEH As String, CIJEV_SUFIKS_PROFILA_HID As String, TEKST_VEL_TEKSTA_SHEMA As Double,
                                    TEKST_SIRINA_TEKSTA_SHEMA As Double, TEKST_MIN_DULJINA_SHEMA As Double, INT_GASI_LEJERE As Integer) As Boolean
        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")
            ' CStr formats a Double with the current culture, so on a comma-decimal system 0.6 is
            ' stored as "0,6". The getter defaults always use a dot, so readers can see either
            ' form.
            key.SetValue("TEKST_VEL_TEKSTA", CStr(TEKST_VEL_TEKSTA))
            key.SetValue("TEKST_SIRINA_TEKSTA", CStr(TEKST_SIRINA_TEKSTA))
            key.SetValue("TEKST_MIN_DULJINA", CStr(TEKST_MIN_DULJINA))
            key.SetValue("SAN_CUR_PROFIL", CStr(SAN_CUR_PROFIL))
            key.SetValue("TEH_CUR_PROFIL", CStr(TEH_CUR_PROFIL))
            key.SetValue("HID_CUR_PROFIL", CStr(HID_CUR_PROFIL))
            ' SetValue throws on a Nothing value, so a Nothing suffix makes the call return False
            ' after the six numeric values are already written.
            key.SetValue("CIJEV_SUFIKS_PROFILA_SAN", CIJEV_SUFIKS_PROFILA_SAN)
            key.SetValue("CIJEV_SUFIKS_PROFILA_TEH", CIJEV_SUFIKS_PROFILA_TEH)
            key.SetValue("CIJEV_SUFIKS_PROFILA_HID", CIJEV_SUFIKS_PROFILA_HID)
            key.SetValue("TEKST_VEL_TEKSTA_SHEMA", CStr(TEKST_VEL_TEKSTA_SHEMA))
            key.SetValue("TEKST_SIRINA_TEKSTA_SHEMA", CStr(TEKST_SIRINA_TEKSTA_SHEMA))
            key.SetValue("TEKST_MIN_DULJINA_SHEMA", CStr(TEKST_MIN_DULJINA_SHEMA))
            key.SetValue("INT_GASI_LEJERE", CStr(INT_GASI_LEJERE))
            key.Close()
            Return True
            End Using
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Under On Error Resume Next, a throw from LicencaHelper.SerijskiBroj leaves vr as Nothing, so
    ''' the function returns Nothing.
    ''' </summary>
    Public Shared Function racunanje_bc1() As String
        On Error Resume Next
        Dim vr As String = LicencaHelper.SerijskiBroj()

        racunanje_bc1 = vr
    End Function
End Class
