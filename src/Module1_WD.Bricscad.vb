Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Control 'dodaje se jer mi logika neda Controls.clear
Partial Module Module1_WD

    ' *****Deklaracije Veliki dio AutoCad konstanti************
    Public frm_bROJAC1 As New Form_brojac1


    ''' <summary>
    ''' Module fields are shared for the whole session, so every command works with this one form
    ''' instance.
    ''' </summary>
    Public frm_brisi As New Form_b_f

    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error report why the user32 call failed. hWnd must be
    ''' a window handle owned by the calling thread's input queue.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Function SetFocus(ByVal hWnd As IntPtr) As IntPtr

    End Function
    Public frm_nivo As New Form1_Nivo
    Public mypalleteWD As New Control1_Nivo

    '--------------------------------------------------------------------------
    '--------------------------------------------------------------------------
    '--------HATCH ROZA-----------//legenda za crtanje tekstova//-------
    '----------WD------------------------------------------------------

    '------------------------

    '-----------------------------------

    'LIST-------------------------
    '-----------------------------
    '-------------------DUZINA TEKST ------------------------------


    Public LIST_ID_block As New List(Of Teigha.DatabaseServices.ObjectId)
    Public LIST_POZ_block As New List(Of Teigha.Geometry.Point3d)
    '-----------
    Public LIST_ID_line As New List(Of Teigha.DatabaseServices.ObjectId)
    Public LIST_ID_line_SHEMA As New List(Of Teigha.DatabaseServices.ObjectId)
    Public LIST_POZ_EP_line As New List(Of Teigha.Geometry.Point3d)
    '----------------------------------------------

    ''' <summary>
    ''' Counts every entity in the active drawing that carries extended data registered under
    ''' SolvoZa_CIJEV, whatever its type or layer. Any prompt status other than OK gives 0. With no
    ''' declared return type, callers receive the count as Object.
    ''' </summary>
    Function broj_objekta_ISS()
        Dim filList(0) As Teigha.DatabaseServices.TypedValue
        ' Group code 1001 in a selection filter matches the extended data application name, so
        ' only entities tagged with this exact name are selected.
        filList(0) = (New Teigha.DatabaseServices.TypedValue(1001, "SolvoZa_CIJEV"))
        Dim objectFilter As New Bricscad.EditorInput.SelectionFilter(filList)
        ' Only the document currently in front is searched; other open drawings are not counted.
        Dim ed As Bricscad.EditorInput.Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim promptSsPres As Bricscad.EditorInput.PromptSelectionResult = ed.SelectAll(objectFilter)
        If promptSsPres.Status = Bricscad.EditorInput.PromptStatus.OK Then
            Dim selSet As Bricscad.EditorInput.SelectionSet = promptSsPres.Value
            Return selSet.Count
        Else
            Return 0
        End If
    End Function
End Module
