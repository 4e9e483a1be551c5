Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports ACadColor = Autodesk.AutoCAD.Colors.Color
Imports Exception = System.Exception
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application




Partial Module Module1_WD
    Public POM_SERVER As Integer
    ''' <summary>
    ''' Win32 call that moves keyboard focus to the window with this handle and returns the handle
    ''' that had focus before.
    ''' </summary>
    Public Declare Auto Function SetFocus Lib "user32.dll" Alias "SetFocus" (ByVal hWnd As IntPtr) As IntPtr
    Public pokazatelj As Integer
    Public objekt As Line
    Public ES_LIN_PM_ID As ObjectId
    Public kut_rotacije As Double

    Public TEKST_VEL_TEKSTA As Double
    Public TEKST_VEL_TEKSTA_SHEMA As Double
    Public TEKST_MIN_DULJINA As Double
    Public TEKST_MIN_DULJINA_SHEMA As Double
    Public TEKST_SIRINA_TEKSTA As Double
    Public TEKST_SIRINA_TEKSTA_SHEMA As Double
    Public HID_CUR_PROFIL As Double
    Public SAN_CUR_PROFIL As Double
    Public TEH_CUR_PROFIL As Double
    Public CIJEV_SUFIKS_PROFILA As String
    Public CIJEV_SUFIKS_PROFILA_SAN As String
    Public CIJEV_SUFIKS_PROFILA_TEH As String
    Public CIJEV_SUFIKS_PROFILA_HID As String

    Public pt_prva As Point3d
    Public pt_druga As Point3d
    Public pt_prva_1 As Point3d
    Public pt_druga_1 As Point3d

    Public din_g_Object_ID_1 As ObjectId
    Public din_g_Object_ID_2 As ObjectId
    Public din_g_Object_ID_3 As ObjectId

    Public pt_V_TOCKA_1 As Point3d
    Public pt_V_TOCKA_2 As Point3d
    Public pt_V_TOCKA_3 As Point3d
    Public FLIP_JIG As Integer
    Public PRIJASNJA_OPCIJA As String
    Public din_S_Object_ID_3 As ObjectId
    Public din_S_Object_ID_2 As ObjectId
    Public din_S_Object_ID_1 As ObjectId

    Public crvena_tocka_sjeciste As Point3d
    Public narandasta_tocka_sjeciste As Point3d

    Public LIST_Naziv_1 As New List(Of String)
    Public LIST_Visina_2 As New List(Of String)
    Public LIST_pt1_x_3 As New List(Of String)
    Public LIST_pt1_y_4 As New List(Of String)
    Public LIST_pt2_x_5 As New List(Of String)
    Public LIST_pt2_y_6 As New List(Of String)
    Public LIST_pt_x_7 As New List(Of String)
    Public LIST_pt_y_8 As New List(Of String)
    Public LIST_dist1_x As New List(Of Double)
    Public LIST_dist1_y As New List(Of Double)
    Public LIST_dist2_x As New List(Of Double)
    Public LIST_dist2_y As New List(Of Double)
    Public LIST_ID_block As New List(Of ObjectId)
    Public LIST_POZ_block As New List(Of Point3d)
    Public LIST_vis_blocka As New List(Of Double)
    Public LIST_ID_line As New List(Of ObjectId)
    Public LIST_ID_line_SHEMA As New List(Of ObjectId)
    Public LIST_POZ_EP_line As New List(Of Point3d)
    Public LIST_kut_line As New List(Of Double)
    Public LIST_kut_block As New List(Of Double)

    '**********************************************
    Public POM_SERVER_TEKST As String = "https://licenses.example/api/licenses/"
    Public POM_SERVER_EMAIL As String
    Public SOLVOZA_VERZIJA As Integer = 4
    Public Naziv_aplikacije As String = "SolvoZa"

    Public Sam_status As Integer = 0


    ''' <summary>
    ''' Forms and the palette control are created once, when the module is first used, so every tool
    ''' shares the same instance for the session.
    ''' </summary>
    Public frm_nivo As Form1_Nivo = New Form1_Nivo
    Public mypalleteWD As Control1_Nivo = New Control1_Nivo


    Public frm_brisi As Form_b_f = New Form_b_f

    Public crt_ident_oznaka As Integer
    Public crt_ident_rotacija As Double

    Public pt_proracun As Point3d
    ''' <summary>
    ''' Angles in radians, rounded to 10 decimals, e.g. 90° = π/2 ≈ 1.5707963268 and 270° = 3π/2 ≈
    ''' 4.7123889804.
    ''' </summary>
    Public kut270 As Double = 4.7123889804
    Public kut180 As Double = 3.1415926536
    Public kut90 As Double = 1.5707963268
    Public kut0 As Double = 0.0
    Public kut45 As Double = 0.7853981634
    Public kut360 As Double = 6.2831853072
    Public kut225 As Double = 3.926990817
    Public kut135 As Double = 2.3561944902
    Public kut315 As Double = 5.4977871438
    ''' <summary>
    ''' 0.5° = π/360 ≈ 0.00872664626; KUT0005 is one hundredth of that, i.e. 0.005°.
    ''' </summary>
    Public kut05 As Double = 0.00872664626
    Public KUT0005 As Double = 0.0000872664626
    Public VIPkorisnik As String


    Public INT_K_M_B As Integer


    Public broj_public As Double
    Public PUBLIC_SPECCIJEVI_TIP_objekta As Integer

    Public WDvisina_vertikale_int As Integer
    Public velicina_vertikale As Integer = 2

    Public razmak_izmedu_cijevi As Double = 4.5
    Public ident_g_obuhvata As Integer
    Public pt3_druga_t_g_obuhvata As Point3d
    Public pt3_prva_t_g_obuhvata As Point3d
    Public pt3_fiksna_t_g_obuhvata As Point3d

    Public Novi_nivo_int As Integer
    Public INT_GASI_LEJERE As Integer = 1
    Public ind_public As Integer
    Public alat_int As Integer


    Public int_boja_jiga_1_linija As Integer
    Public CIJEV_KORISTI_SUFIKS_VRSTE_VODE As Integer = 1
    Public JIG_TEKSTA As Integer = 1
    Public BROJAC_PUTA As Integer


    Public din_crt_cijevi As Integer
    Public din_crtanje_ident As Integer
    Public din_pt3_prva_t_crtanje As Point3d
    Public din_pt3_druga_t_crtanje As Point3d
    Public din_dinamicni_gumb As Integer
    Public DULJ_LINIJE_1 As New List(Of Double)
    Public KUT_DULJ_LINIJE_1 As New List(Of Double)
    Public DULJ_LINIJE_2 As New List(Of Double)
    Public KUT_DULJ_LINIJE_2 As New List(Of Double)
    Public broj_crtanje_tocke As Integer

    Public point_START_KOPIRAJ As Point3d
    Public point_KOPIRAJ As Point3d

    Public BOJA_LINIJE_KOPIRAJ As New List(Of Integer)
    Public ident_kopiraj As Integer
    Public BOOL_GASI_LEJERE As Boolean

    Public LINIJA_ID_f_cijev_1 As ObjectId
    Public LINIJA_ID_f_cijev_2 As ObjectId
    Public LINIJA_ID_f_cijev_3 As ObjectId
    Public LINIJA_BR_f_cijev As Integer

    Public frm_bROJAC1 As Form_brojac1 = New Form_brojac1

    Public Ident_shema As Integer


    Public Sub gasi_start_bar()
        ' Every failing call below is skipped instead of thrown, so success is only visible
        ' through Err.Number; the sub never raises an error to its caller.
        On Error Resume Next

        'System variable echo can be either 0 or 1. See the document for a complete list at:
        '  http://help.autodesk.com/view/ACDLT/2020/ENU/?guid=GUID-85025342-569E-4E04-97A6-26D083BAECEF

        Dim i As String
        ' Under Option Strict Off the returned object is converted to String implicitly; only its
        ' leading characters are compared below.
        i = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ACADVER") 'Izvlaci verziju AC  16.2s (LMS Tech), 20(2015), 20.1 (2016), 21.1 (2017)
        ' Any version string not starting with "2" falls through, and no system variable is
        ' changed.
        If Left(i, 1) = "2" Then                            'Desna strana ovog mora biti "String"

            ' Only the exact "20.0" prefix takes this branch; "20.1", "21.x" and the rest use
            ' STARTMODE below.
            If Left(i, 4) = "20.0" Then                 'If acad version is 20.0 -- displays version 20.0 from Help About

                ' Clears any error left from the ACADVER read, so the test below reflects only the
                ' NEWTABMODE read.
                Err.Number = 0 'Clear the Error number at beginning of each SUB Because omiting can cause you problems in other part of your program
                Dim startup As Integer                  'The startup and newtabmode settings are not compatible with each other.
                ' This read acts as a probe: if the variable is missing or its value will not
                ' convert to Integer, Err is set and nothing is written.
                startup = (Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("NEWTABMODE"))

                '     NEWTABMODE {0 | 1}
                '             When starting AutoCAD 2012 where the sysvar is supported, the default is Enable New Tab.
                '             Note: This system variable is saved in the user system file.
                '             0		Disables the addition of new model tabs at startup or with use of the -LAYOUT command
                '             1       (Default) Enables the addition of new model tabs when using the -LAYOUT command, or when starting with a template or a drawing that does not contain layouts, such as one created with the INTERFERECHECK command. Layouts can be copied between drawings and altered.

                If Err.Number <> 0 Then                 'IF - END FE IF will cause this Error. So, if startup tab is set to -LAYOUT Then PLUGIN ignores changes. NO Error or other Programming errors displayed.
                    Err.Number = 0                      'enable the system to ignore this error and continue processing the rest of the code
                Else
                    ' If this call fails, the STARTUP write below still runs because errors are
                    ' resumed.
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("NEWTABMODE", 0)  'Set Start tab to Model
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("STARTUP", 0)  'Turn Off AutoCAD start tab functions
                End If
                '****************************************************************************
            Else                                        'for All other versions

                ' Clears any earlier error so the test below reflects only the STARTMODE read.
                Err.Number = 0                          'Clear the Error number at beginning of each SUB Because omiting can cause you problems in other part of your program
                Dim startmode As Integer                '0-- start by displaying Create New Drawing dialog 1-- start with the default drawing
                ' As above, this read is a probe; STARTMODE and STARTUP are written only when it
                ' succeeds.
                startmode = (Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("STARTMODE"))

                'STARTMODE requires one integer value
                '
                'This system variable is supported in AutoCAD 2009 and later.
                'Determines whether to display the Create New Drawing dialog when AutoCAD starts. Make sure to set the FILEDIA system variable to 1 so that this will work.
                '        0    AutoCAD displays the Create New Drawing dialog box when a new drawing is started.
                '        1    AutoCAD uses the default drawing when starting a new drawing.

                If Err.Number <> 0 Then                 'IF - END FE IF will cause this Error. So, if startup tab is set to -LAYOUT Then PLUGIN ignores changes. NO Error or other Programming errors displayed.
                    Err.Number = 0                      'enable the system to ignore this error and continue processing the rest of the code
                Else
                    ' Each write fails silently on its own; one failing does not stop the other.
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("STARTMODE", 0) 'Set Start tab to Model
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("STARTUP", 0) 'Turn Off AutoCAD start tab functions
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts drawing objects whose extended data is registered under "SolvoZa_CIJEV". There is no
    ''' declared return type, so the Integer is returned as Object. An active document is needed.
    ''' </summary>
    Public Function broj_objekta_ISS()
        ' Upper bound 0, so this array holds exactly one filter entry.
        Dim filterList As TypedValue() = New TypedValue(0) {}
        ' DXF code 1001 matches the extended-data application name, so only objects tagged by the
        ' plug-in are selected.
        filterList.SetValue(New TypedValue(1001, "SolvoZa_CIJEV"), 0)
        Dim filter As SelectionFilter = New SelectionFilter(filterList)
        Dim selRes As PromptSelectionResult = acApp.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)

        ' Any status other than OK, including a drawing with no tagged objects or a cancelled
        ' selection, counts as 0.
        If selRes.Status = PromptStatus.OK Then
            broj_objekta_ISS = selRes.Value.Count
        Else
            broj_objekta_ISS = 0
        End If

    End Function

End Module
