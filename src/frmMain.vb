' Lets the user choose replacement WAV files for a list of sound slots read from setting.ini, then
' save that choice or bundle it into a package whose setup.ini maps each file to the relative path
' it replaces. On load, setting.ini is created with defaults if absent. Its values fill parallel
' arrays indexed by slot: captions, relative target paths and two "destination,source" copy
' tables. mstrWave, the same length, holds the chosen full paths, and the list box rows share
' those indices. Every edit writes mstrWave and then rebuilds the matching row text. Packaging
' copies the files flat into a work folder and compresses it through the Zip32j library when the
' startup probe found it; otherwise it leaves an uncompressed folder.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO

Public Class frmMain
    ''' <summary>
    ''' Both string parameters are marshalled by reference as ANSI buffers. MakePackage passes the
    ''' command line in szCmdLine, an empty output string and a size of 0, and treats a return of 0
    ''' as success.
    ''' </summary>
    <DllImport("Zip32j", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
    Public Shared Function Zip(ByVal hWnd As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szCmdLine As String, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szOutPut As String, _
    ByVal dwsize As Integer) As Integer
    End Function
    ''' <summary>
    ''' Called only as a probe in frmMain_Load: if the library or entry point cannot be loaded, the
    ''' call throws and compression is switched off for the session.
    ''' </summary>
    <DllImport("Zip32j", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
    Public Shared Function ZipGetVersion() As Short
    End Function

    ''' <summary>
    ''' Install folder read from the common section. btnPlay prefixes it to a slot's relative path
    ''' when that slot has no replacement.
    ''' </summary>
    Private mstrCrossfirePath As String
    ''' <summary>
    ''' Display text for each slot; its length sets the size of mstrWrite and mstrWave, and its
    ''' order fixes the list box row order.
    ''' </summary>
    Private mstrCaption() As String
    ''' <summary>
    ''' Relative target path per slot. It is written to the package and saved files, and
    ''' reverse-looked-up by btnOpen to find a slot from a path.
    ''' </summary>
    Private mstrWrite() As String
    ''' <summary>
    ''' Full path of the replacement chosen for each slot. After ReDim the elements are Nothing,
    ''' which VB string comparison treats as equal to "", so both mean "no replacement".
    ''' </summary>
    Private mstrWave() As String
    ''' <summary>
    ''' Entries "destination,source" as slot indices, read from the CopyBLtoGR keys; btnCopyGRBL
    ''' walks this table.
    ''' </summary>
    Private mstrCopyBLGR() As String
    ''' <summary>
    ''' Entries "destination,source" read from the CopyGRtoBL keys, sized by the CopyBLtoGR count;
    ''' btnCopyBLGR walks this table.
    ''' </summary>
    Private mstrCopyGRBL() As String

    ''' <summary>
    ''' True only when the ZipGetVersion probe at load succeeded; MakePackage reads it to choose
    ''' between compressing and leaving a plain folder.
    ''' </summary>
    Private mblnZip As Boolean

    ''' <summary>
    ''' Order matters: the stale work folder is removed first, the settings must exist before they
    ''' are read, and the arrays must be filled before the list is built from mstrCaption.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strCaption As String

        ' A work folder left by an interrupted package is removed so MakePackage never appends to
        ' an old setup.ini.
        If Directory.Exists(Application.StartupPath & "\work") = True Then
            Directory.Delete(Application.StartupPath & "\work", True)
        End If
        ' Defaults are written only when the file is missing; an existing file is never
        ' overwritten here.
        If File.Exists(Application.StartupPath & "\setting.ini") = False Then
            MsgBox("設定ファイルがないので作成します")
            CreateIniFile()
        End If
        ' Only the "english" section is ever loaded, so every slot array reflects that section's
        ' keys.
        OpenSettingFile("english")
        ' Any exception from the probe, such as the DLL not being found, is swallowed and simply
        ' disables compression.
        Try
            frmMain.ZipGetVersion()
            mblnZip = True
        Catch exp As Exception
            mblnZip = False
        End Try
        For Each strCaption In mstrCaption
            lstSE.Items.Add(strCaption)
        Next
        ' Assumes at least one caption was loaded; with an empty list, selecting row 0 is not
        ' possible.
        lstSE.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Arrays are sized by counting consecutive numbered keys from 0 until the first empty value,
    ''' so a gap ends the list. With Caption0 to Caption83 present, i stops at 84 and each
    ''' caption-sized array gets upper bound 83, that is 84 slots.
    ''' </summary>
    Public Sub OpenSettingFile(ByVal strSetName As String)
        Dim i As Integer
        Dim intMax As Integer
        Dim objIni As InitialFile
        Dim strFname As String

        objIni = New InitialFile
        strFname = Application.StartupPath & "\setting.ini"
        mstrCrossfirePath = objIni.GetInitial(strFname, "common", "CrossfireInstalledPath", "")

        ' Counting stops at the first key whose value is empty; a later key after a gap is
        ' ignored.
        i = 0
        Do While objIni.GetInitial(strFname, strSetName, "Caption" & i, "") <> ""
            i = i + 1
        Loop
        ' With no Caption0 at all, intMax is -1 and ReDim yields empty arrays.
        intMax = i - 1
        ReDim mstrCaption(intMax)
        ReDim mstrWrite(intMax)
        ' mstrWave is only resized, never read from the file, so every slot starts with no
        ' replacement. Reloading discards any earlier choices.
        ReDim mstrWave(intMax)
        ' The copy tables are counted by the CopyBLtoGR keys alone; CopyGRtoBL is then read for
        ' the same number of entries, missing ones becoming "".
        i = 0
        Do While objIni.GetInitial(strFname, strSetName, "CopyBLtoGR" & i, "") <> ""
            i = i + 1
        Loop
        intMax = i - 1
        ReDim mstrCopyBLGR(intMax)
        ReDim mstrCopyGRBL(intMax)

        For i = 0 To mstrCaption.GetUpperBound(0)
            mstrCaption(i) = objIni.GetInitial(strFname, strSetName, "Caption" & i, "")
        Next i
        ' Write values are read for as many slots as there are captions, so a missing WriteN
        ' leaves that slot's target as "".
        For i = 0 To mstrWrite.GetUpperBound(0)
            mstrWrite(i) = objIni.GetInitial(strFname, strSetName, "Write" & i, "")
        Next i
        For i = 0 To mstrCopyBLGR.GetUpperBound(0)
            mstrCopyBLGR(i) = objIni.GetInitial(strFname, strSetName, "CopyBLtoGR" & i, "")
        Next i
        ' Both copy tables share the CopyBLtoGR count, so the two directions must list the same
        ' number of pairs.
        For i = 0 To mstrCopyGRBL.GetUpperBound(0)
            mstrCopyGRBL(i) = objIni.GetInitial(strFname, strSetName, "CopyGRtoBL" & i, "")
        Next i
    End Sub

    ''' <summary>
    ''' Each SetInitial writes one key. The defaults give 84 slots: captions 0 to 40 are BL, 41 to
    ''' 79 are GR and 80 to 83 are "?".
    ''' </summary>
    Public Sub CreateIniFile()
        Dim strFname As String
        Dim objIni As InitialFile
        objIni = New InitialFile
        strFname = Application.StartupPath & "\setting.ini"

        ' The install path default is only a guess; btnPlay builds full paths from whatever value
        ' this key holds.
        objIni.SetInitial(strFname, "common", "CrossfireInstalledPath", "C:\Program Files\Arario\CrossFire")
        objIni.SetInitial(strFname, "common", "BackupPath", "backup")

        ' Caption N and WriteN must describe the same slot, because every array shares the index
        ' N.
        objIni.SetInitial(strFname, "english", "Caption0", "BL : ヘッドショット")
        objIni.SetInitial(strFname, "english", "Caption1", "BL : ナイフキル")
        objIni.SetInitial(strFname, "english", "Caption2", "BL : グレネードキル")
        objIni.SetInitial(strFname, "english", "Caption3", "BL : 2連続キル")
        objIni.SetInitial(strFname, "english", "Caption4", "BL : 3連続キル")
        objIni.SetInitial(strFname, "english", "Caption5", "BL : 4連続キル")
        objIni.SetInitial(strFname, "english", "Caption6", "BL : 5連続キル")
        objIni.SetInitial(strFname, "english", "Caption7", "BL : 6連続キル")
        objIni.SetInitial(strFname, "english", "Caption8", "BL : 7連続キル")
        objIni.SetInitial(strFname, "english", "Caption9", "BL : 8連続キル")
        objIni.SetInitial(strFname, "english", "Caption10", "BL : 死亡時（通常）")
        objIni.SetInitial(strFname, "english", "Caption11", "BL : 死亡時（落下）")
        objIni.SetInitial(strFname, "english", "Caption12", "BL : フラッシュ（自分）")
        objIni.SetInitial(strFname, "english", "Caption13", "BL : グレネード（自分）")
        objIni.SetInitial(strFname, "english", "Caption14", "BL : スモーク（自分）")
        objIni.SetInitial(strFname, "english", "Caption15", "BL : フラッシュ（味方）")
        objIni.SetInitial(strFname, "english", "Caption16", "BL : グレネード（味方）")
        objIni.SetInitial(strFname, "english", "Caption17", "BL : スモーク（味方）")
        objIni.SetInitial(strFname, "english", "Caption18", "BL : Aにボム設置1（自分）")
        objIni.SetInitial(strFname, "english", "Caption19", "BL : Aにボム設置2（自分）")
        objIni.SetInitial(strFname, "english", "Caption20", "BL : Bにボム設置1（自分）")
        objIni.SetInitial(strFname, "english", "Caption21", "BL : Bにボム設置2（自分）")
        objIni.SetInitial(strFname, "english", "Caption22", "BL : Aにボム設置1（味方）")
        objIni.SetInitial(strFname, "english", "Caption23", "BL : Aにボム設置2（味方）")
        objIni.SetInitial(strFname, "english", "Caption24", "BL : Bにボム設置1（味方）")
        objIni.SetInitial(strFname, "english", "Caption25", "BL : Bにボム設置2（味方）")
        objIni.SetInitial(strFname, "english", "Caption26", "BL : Round_End_Defuse")
        objIni.SetInitial(strFname, "english", "Caption27", "BL : Round_End_DM_BL")
        objIni.SetInitial(strFname, "english", "Caption28", "BL : ラウンド引き分け")
        objIni.SetInitial(strFname, "english", "Caption29", "BL : ラウンド敗北")
        objIni.SetInitial(strFname, "english", "Caption30", "BL : ラウンド勝利")
        objIni.SetInitial(strFname, "english", "Caption31", "BL : ラウンドスタート1")
        objIni.SetInitial(strFname, "english", "Caption32", "BL : ラウンドスタート2")
        objIni.SetInitial(strFname, "english", "Caption33", "BL : ラウンドスタート3")
        objIni.SetInitial(strFname, "english", "Caption34", "BL : ラウンドスタート4")
        objIni.SetInitial(strFname, "english", "Caption35", "BL : ラウンドスタート5")
        objIni.SetInitial(strFname, "english", "Caption36", "BL : ラウンドスタートGM")
        objIni.SetInitial(strFname, "english", "Caption37", "BL : ステージスタートDM")
        objIni.SetInitial(strFname, "english", "Caption38", "BL : ステージスタートGM")
        objIni.SetInitial(strFname, "english", "Caption39", "BL : ステージスタートTDM")
        objIni.SetInitial(strFname, "english", "Caption40", "BL : ステージスタートTM")
        ' The GR block has 39 entries against 41 for BL, so the same event is not at a fixed
        ' offset on both sides (round start 6 at 74 has no BL partner).
        objIni.SetInitial(strFname, "english", "Caption41", "GR : ヘッドショット")
        objIni.SetInitial(strFname, "english", "Caption42", "GR : ナイフキル")
        objIni.SetInitial(strFname, "english", "Caption43", "GR : グレネードキル")
        objIni.SetInitial(strFname, "english", "Caption44", "GR : 2連続キル")
        objIni.SetInitial(strFname, "english", "Caption45", "GR : 3連続キル")
        objIni.SetInitial(strFname, "english", "Caption46", "GR : 4連続キル")
        objIni.SetInitial(strFname, "english", "Caption47", "GR : 5連続キル")
        objIni.SetInitial(strFname, "english", "Caption48", "GR : 6連続キル")
        objIni.SetInitial(strFname, "english", "Caption49", "GR : 7連続キル")
        objIni.SetInitial(strFname, "english", "Caption50", "GR : 8連続キル")
        objIni.SetInitial(strFname, "english", "Caption51", "GR : 死亡時（通常）")
        objIni.SetInitial(strFname, "english", "Caption52", "GR : 死亡時（落下）")
        objIni.SetInitial(strFname, "english", "Caption53", "GR : フラッシュ（自分）")
        objIni.SetInitial(strFname, "english", "Caption54", "GR : グレネード（自分）")
        objIni.SetInitial(strFname, "english", "Caption55", "GR : スモーク（自分）")
        objIni.SetInitial(strFname, "english", "Caption56", "GR : フラッシュ（味方）")
        objIni.SetInitial(strFname, "english", "Caption57", "GR : グレネード（味方）")
        objIni.SetInitial(strFname, "english", "Caption58", "GR : スモーク（味方）")
        objIni.SetInitial(strFname, "english", "Caption59", "GR : Aにボム発見（自分）")
        objIni.SetInitial(strFname, "english", "Caption60", "GR : Bにボム発見（自分）")
        objIni.SetInitial(strFname, "english", "Caption61", "GR : Aにボム発見（味方）")
        objIni.SetInitial(strFname, "english", "Caption62", "GR : Bにボム発見（味方）")
        objIni.SetInitial(strFname, "english", "Caption63", "GR : ボム解除")
        objIni.SetInitial(strFname, "english", "Caption64", "GR : Round_End_Defuse")
        objIni.SetInitial(strFname, "english", "Caption65", "GR : Round_End_DM")
        objIni.SetInitial(strFname, "english", "Caption66", "GR : ラウンド引き分け")
        objIni.SetInitial(strFname, "english", "Caption67", "GR : ラウンド敗北")
        objIni.SetInitial(strFname, "english", "Caption68", "GR : ラウンド勝利")
        objIni.SetInitial(strFname, "english", "Caption69", "GR : ラウンドスタート1")
        objIni.SetInitial(strFname, "english", "Caption70", "GR : ラウンドスタート2")
        objIni.SetInitial(strFname, "english", "Caption71", "GR : ラウンドスタート3")
        objIni.SetInitial(strFname, "english", "Caption72", "GR : ラウンドスタート4")
        objIni.SetInitial(strFname, "english", "Caption73", "GR : ラウンドスタート5")
        objIni.SetInitial(strFname, "english", "Caption74", "GR : ラウンドスタート6")
        objIni.SetInitial(strFname, "english", "Caption75", "GR : ラウンドスタートGM")
        objIni.SetInitial(strFname, "english", "Caption76", "GR : ステージスタートDM")
        objIni.SetInitial(strFname, "english", "Caption77", "GR : ステージスタートGM")
        objIni.SetInitial(strFname, "english", "Caption78", "GR : ステージスタートTDM")
        objIni.SetInitial(strFname, "english", "Caption79", "GR : ステージスタートTM")
        ' These last four slots appear in neither copy table.
        objIni.SetInitial(strFname, "english", "Caption80", "? : stage_start_DM")
        objIni.SetInitial(strFname, "english", "Caption81", "? : stage_start_GM")
        objIni.SetInitial(strFname, "english", "Caption82", "? : stage_start_TDM")
        objIni.SetInitial(strFname, "english", "Caption83", "? : stage_start_TM")

        ' Write values are relative to the install folder. btnPlay joins them with a backslash,
        ' and btnOpen and the package setup.ini match slots by these exact strings.
        objIni.SetInitial(strFname, "english", "Write0", "rez\Snd2\english\Message\Headshot_BL.wav")
        objIni.SetInitial(strFname, "english", "Write1", "rez\Snd2\english\Message\Knifekill_BL.wav")
        objIni.SetInitial(strFname, "english", "Write2", "rez\Snd2\english\Message\Grenadekill_BL.wav")
        objIni.SetInitial(strFname, "english", "Write3", "rez\Snd2\english\Message\MultiKill_2_BL.wav")
        objIni.SetInitial(strFname, "english", "Write4", "rez\Snd2\english\Message\MultiKill_3_BL.wav")
        objIni.SetInitial(strFname, "english", "Write5", "rez\Snd2\english\Message\MultiKill_4_BL.wav")
        objIni.SetInitial(strFname, "english", "Write6", "rez\Snd2\english\Message\MultiKill_5_BL.wav")
        objIni.SetInitial(strFname, "english", "Write7", "rez\Snd2\english\Message\MultiKill_6_BL.wav")
        objIni.SetInitial(strFname, "english", "Write8", "rez\Snd2\english\Message\MultiKill_7_BL.wav")
        objIni.SetInitial(strFname, "english", "Write9", "rez\Snd2\english\Message\MultiKill_8_BL.wav")
        objIni.SetInitial(strFname, "english", "Write10", "rez\Snd2\english\Message\Die_HighDamage_BL.wav")
        objIni.SetInitial(strFname, "english", "Write11", "rez\Snd2\english\Message\Die_LowDamage_BL.wav")
        objIni.SetInitial(strFname, "english", "Write12", "rez\Snd2\english\Message\Fireinthehole_Flashbang_BL_C.wav")
        objIni.SetInitial(strFname, "english", "Write13", "rez\Snd2\english\Message\Fireinthehole_Grenade_BL_C.wav")
        objIni.SetInitial(strFname, "english", "Write14", "rez\Snd2\english\Message\Fireinthehole_Smoke_BL_C.wav")
        objIni.SetInitial(strFname, "english", "Write15", "rez\Snd2\english\Message\Fireinthehole_Flashbang_BL.wav")
        objIni.SetInitial(strFname, "english", "Write16", "rez\Snd2\english\Message\Fireinthehole_grenade_BL.wav")
        objIni.SetInitial(strFname, "english", "Write17", "rez\Snd2\english\Message\Fireinthehole_smoke_BL.wav")
        objIni.SetInitial(strFname, "english", "Write18", "rez\Snd2\english\Message\Bomb_plant_BL_A_1_C.wav")
        objIni.SetInitial(strFname, "english", "Write19", "rez\Snd2\english\Message\Bomb_plant_BL_A_2_C.wav")
        objIni.SetInitial(strFname, "english", "Write20", "rez\Snd2\english\Message\Bomb_plant_BL_B_1_C.wav")
        objIni.SetInitial(strFname, "english", "Write21", "rez\Snd2\english\Message\Bomb_plant_BL_B_2_C.wav")
        objIni.SetInitial(strFname, "english", "Write22", "rez\Snd2\english\Message\Bomb_plant_BL_A_1.wav")
        objIni.SetInitial(strFname, "english", "Write23", "rez\Snd2\english\Message\Bomb_plant_BL_A_2.wav")
        objIni.SetInitial(strFname, "english", "Write24", "rez\Snd2\english\Message\Bomb_plant_BL_B_1.wav")
        objIni.SetInitial(strFname, "english", "Write25", "rez\Snd2\english\Message\Bomb_plant_BL_B_2.wav")
        objIni.SetInitial(strFname, "english", "Write26", "rez\Snd2\english\Message\Round_End_Defuse_BL.wav")
        objIni.SetInitial(strFname, "english", "Write27", "rez\Snd2\english\Message\Round_End_DM_BL.wav")
        objIni.SetInitial(strFname, "english", "Write28", "rez\Snd2\english\Message\Round_End_Draw_BL.wav")
        objIni.SetInitial(strFname, "english", "Write29", "rez\Snd2\english\Message\Round_End_Lose_BL.wav")
        objIni.SetInitial(strFname, "english", "Write30", "rez\Snd2\english\Message\Round_End_Win_BL.wav")
        objIni.SetInitial(strFname, "english", "Write31", "rez\Snd2\english\Message\Round_start_BL_1.wav")
        objIni.SetInitial(strFname, "english", "Write32", "rez\Snd2\english\Message\Round_start_BL_2.wav")
        objIni.SetInitial(strFname, "english", "Write33", "rez\Snd2\english\Message\Round_start_BL_3.wav")
        objIni.SetInitial(strFname, "english", "Write34", "rez\Snd2\english\Message\Round_start_BL_4.wav")
        objIni.SetInitial(strFname, "english", "Write35", "rez\Snd2\english\Message\Round_start_BL_5.wav")
        objIni.SetInitial(strFname, "english", "Write36", "rez\Snd2\english\Message\Round_start_BL_GM.wav")
        objIni.SetInitial(strFname, "english", "Write37", "rez\Snd2\english\Message\stage_start_DM_BL.wav")
        objIni.SetInitial(strFname, "english", "Write38", "rez\Snd2\english\Message\stage_start_GM_BL.wav")
        objIni.SetInitial(strFname, "english", "Write39", "rez\Snd2\english\Message\stage_start_TDM_BL.wav")
        objIni.SetInitial(strFname, "english", "Write40", "rez\Snd2\english\Message\stage_start_TM_BL.wav")
        objIni.SetInitial(strFname, "english", "Write41", "rez\Snd2\english\Message\Headshot_GR.wav")
        objIni.SetInitial(strFname, "english", "Write42", "rez\Snd2\english\Message\Knifekill_GR.wav")
        objIni.SetInitial(strFname, "english", "Write43", "rez\Snd2\english\Message\Grenadekill_GR.wav")
        objIni.SetInitial(strFname, "english", "Write44", "rez\Snd2\english\Message\MultiKill_2_GR.wav")
        objIni.SetInitial(strFname, "english", "Write45", "rez\Snd2\english\Message\MultiKill_3_GR.wav")
        objIni.SetInitial(strFname, "english", "Write46", "rez\Snd2\english\Message\MultiKill_4_GR.wav")
        objIni.SetInitial(strFname, "english", "Write47", "rez\Snd2\english\Message\MultiKill_5_GR.wav")
        objIni.SetInitial(strFname, "english", "Write48", "rez\Snd2\english\Message\MultiKill_6_GR.wav")
        objIni.SetInitial(strFname, "english", "Write49", "rez\Snd2\english\Message\MultiKill_7_GR.wav")
        objIni.SetInitial(strFname, "english", "Write50", "rez\Snd2\english\Message\MultiKill_8_GR.wav")
        objIni.SetInitial(strFname, "english", "Write51", "rez\Snd2\english\Message\Die_HighDamage_GR.wav")
        objIni.SetInitial(strFname, "english", "Write52", "rez\Snd2\english\Message\Die_LowDamage_GR.wav")
        objIni.SetInitial(strFname, "english", "Write53", "rez\Snd2\english\Message\Fireinthehole_Flashbang_GR_C.wav")
        objIni.SetInitial(strFname, "english", "Write54", "rez\Snd2\english\Message\Fireinthehole_Grenade_GR_C.wav")
        objIni.SetInitial(strFname, "english", "Write55", "rez\Snd2\english\Message\Fireinthehole_Smoke_GR_C.wav")
        objIni.SetInitial(strFname, "english", "Write56", "rez\Snd2\english\Message\Fireinthehole_Flashbang_GR.wav")
        objIni.SetInitial(strFname, "english", "Write57", "rez\Snd2\english\Message\Fireinthehole_Grenade_GR.wav")
        objIni.SetInitial(strFname, "english", "Write58", "rez\Snd2\english\Message\Fireinthehole_Smoke_GR.wav")
        objIni.SetInitial(strFname, "english", "Write59", "rez\Snd2\english\Message\Found_A_Bomb_GR_1_C.wav")
        objIni.SetInitial(strFname, "english", "Write60", "rez\Snd2\english\Message\Found_B_Bomb_GR_1_C.wav")
        objIni.SetInitial(strFname, "english", "Write61", "rez\Snd2\english\Message\Found_A_Bomb_GR_1.wav")
        objIni.SetInitial(strFname, "english", "Write62", "rez\Snd2\english\Message\Found_B_Bomb_GR_1.wav")
        objIni.SetInitial(strFname, "english", "Write63", "rez\Snd2\english\Message\Bomb_Plant_GR.wav")
        objIni.SetInitial(strFname, "english", "Write64", "rez\Snd2\english\Message\Round_End_Defuse_GR.wav")
        objIni.SetInitial(strFname, "english", "Write65", "rez\Snd2\english\Message\Round_End_DM_GR.wav")
        objIni.SetInitial(strFname, "english", "Write66", "rez\Snd2\english\Message\Round_End_Draw_GR.wav")
        objIni.SetInitial(strFname, "english", "Write67", "rez\Snd2\english\Message\Round_End_Lose_GR.wav")
        objIni.SetInitial(strFname, "english", "Write68", "rez\Snd2\english\Message\Round_End_Win_GR.wav")
        objIni.SetInitial(strFname, "english", "Write69", "rez\Snd2\english\Message\Round_Start_GR_1.wav")
        objIni.SetInitial(strFname, "english", "Write70", "rez\Snd2\english\Message\Round_Start_GR_2.wav")
        objIni.SetInitial(strFname, "english", "Write71", "rez\Snd2\english\Message\Round_Start_GR_3.wav")
        objIni.SetInitial(strFname, "english", "Write72", "rez\Snd2\english\Message\Round_Start_GR_4.wav")
        objIni.SetInitial(strFname, "english", "Write73", "rez\Snd2\english\Message\Round_Start_GR_5.wav")
        objIni.SetInitial(strFname, "english", "Write74", "rez\Snd2\english\Message\Round_Start_GR_6.wav")
        objIni.SetInitial(strFname, "english", "Write75", "rez\Snd2\english\Message\Round_Start_GR_GM.wav")
        objIni.SetInitial(strFname, "english", "Write76", "rez\Snd2\english\Message\Stage_Start_DM_GR.wav")
        objIni.SetInitial(strFname, "english", "Write77", "rez\Snd2\english\Message\Stage_Start_GM_GR.wav")
        objIni.SetInitial(strFname, "english", "Write78", "rez\Snd2\english\Message\Stage_Start_TDM_GR.wav")
        objIni.SetInitial(strFname, "english", "Write79", "rez\Snd2\english\Message\Stage_Start_TM_GR.wav")
        objIni.SetInitial(strFname, "english", "Write80", "rez\Snd2\english\Message\stage_start_DM.wav")
        objIni.SetInitial(strFname, "english", "Write81", "rez\Snd2\english\Message\stage_start_GM.wav")
        objIni.SetInitial(strFname, "english", "Write82", "rez\Snd2\english\Message\stage_start_TDM.wav")
        objIni.SetInitial(strFname, "english", "Write83", "rez\Snd2\english\Message\stage_start_TM.wav")

        ' Each value is "destination,source"; "0,41" makes slot 0 receive slot 41's file. Under
        ' this key it is consumed by btnCopyGRBL.
        objIni.SetInitial(strFname, "english", "CopyBLtoGR0", "0,41")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR1", "1,42")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR2", "2,43")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR3", "3,44")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR4", "4,45")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR5", "5,46")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR6", "6,47")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR7", "7,48")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR8", "8,49")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR9", "9,50")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR10", "10,51")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR11", "11,52")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR12", "12,53")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR13", "13,54")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR14", "14,55")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR15", "15,56")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR16", "16,57")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR17", "17,58")
        ' The pairing skips slots 18 to 25 on the BL side and 59 to 63 on the GR side, since those
        ' entries have no counterpart.
        objIni.SetInitial(strFname, "english", "CopyBLtoGR18", "26,64")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR19", "27,65")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR20", "28,66")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR21", "29,67")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR22", "30,68")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR23", "31,69")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR24", "32,70")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR25", "33,71")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR26", "34,72")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR27", "35,73")
        ' Here the pairing jumps from 73 to 75, leaving slot 74 out of both copy tables.
        objIni.SetInitial(strFname, "english", "CopyBLtoGR28", "36,75")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR29", "37,76")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR30", "38,77")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR31", "39,78")
        objIni.SetInitial(strFname, "english", "CopyBLtoGR32", "40,79")
        ' Mirror of the list above with destination and source swapped: "41,0" copies slot 0 into
        ' slot 41. It is read by btnCopyBLGR.
        objIni.SetInitial(strFname, "english", "CopyGRtoBL0", "41,0")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL1", "42,1")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL2", "43,2")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL3", "44,3")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL4", "45,4")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL5", "46,5")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL6", "47,6")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL7", "48,7")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL8", "49,8")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL9", "50,9")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL10", "51,10")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL11", "52,11")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL12", "53,12")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL13", "54,13")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL14", "55,14")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL15", "56,15")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL16", "57,16")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL17", "58,17")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL18", "64,26")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL19", "65,27")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL20", "66,28")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL21", "67,29")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL22", "68,30")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL23", "69,31")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL24", "70,32")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL25", "71,33")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL26", "72,34")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL27", "73,35")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL28", "75,36")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL29", "76,37")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL30", "77,38")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL31", "78,39")
        objIni.SetInitial(strFname, "english", "CopyGRtoBL32", "79,40")
    End Sub
    
    ''' <summary>
    ''' Launches the installer only from the application's own folder; the file's existence is
    ''' checked first so a missing file gives a message instead of an exception.
    ''' </summary>
    Private Sub btnBootInstaller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBootInstaller.Click
        If File.Exists(Application.StartupPath & "\CF_SE_Setup.exe") = True Then
            Process.Start(Application.StartupPath & "\CF_SE_Setup.exe")
        Else
            MsgBox("CF_SE_Setup.exe が見つかりませんでした", MsgBoxStyle.Exclamation, "エラー")
        End If
    End Sub

    ''' <summary>
    ''' Only one player is kept; PlaySound replaces it, so at most one sound from this form plays at
    ''' a time.
    ''' </summary>
    Dim player As System.Media.SoundPlayer = Nothing '再生ファイル
    ''' <summary>
    ''' SoundPlayer.Play returns immediately and plays in the background, so the player must stay
    ''' referenced in the field until it is stopped.
    ''' </summary>
    Private Sub PlaySound(ByVal waveFile As String)
        ' The previous player is stopped and disposed before a new one is created, which cuts off
        ' any sound still playing.
        If Not (player Is Nothing) Then
            StopSound() '停止
        End If
        ' The file is opened from the given path; a missing or non-WAV file raises an exception
        ' from here or from Play.
        player = New System.Media.SoundPlayer(waveFile) 'ファイルを開く
        player.Play() '再生する
    End Sub
    ''' <summary>
    ''' Safe to call repeatedly, because clearing the field makes later calls do nothing.
    ''' </summary>
    Private Sub StopSound()
        If Not (player Is Nothing) Then
            player.Stop() '再生を止める
            player.Dispose() 'リソースを解放する
            ' Clearing the field lets PlaySound's Nothing check skip a player that is already
            ' disposed.
            player = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The selected row index is used directly as the slot index into the arrays.
    ''' </summary>
    Private Sub btnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay.Click
        ' With no replacement chosen, the original game file is played. With an install path of
        ' C:\Game and slot 0, this plays C:\Game\rez\Snd2\english\Message\Headshot_BL.wav.
        If mstrWave(lstSE.SelectedIndex) = "" Then
            PlaySound(mstrCrossfirePath & "\" & mstrWrite(lstSE.SelectedIndex))
        Else
            PlaySound(mstrWave(lstSE.SelectedIndex))
        End If
    End Sub
    
    ''' <summary>
    ''' Shares its logic with lstSE_MouseDoubleClick; both replace the selected slot's file after
    ''' checking that file names stay unique.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Dim i As Integer
        Dim flg As Boolean

        ofdOpenWave.Filter = "Waveファイル(*.wav)|*.wav"
        If ofdOpenWave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            flg = True
            For i = 0 To mstrWave.GetUpperBound(0)
                ' Rejects a file whose name equals the file name of another slot's file from a
                ' different full path. With D:\a\hit.wav in slot 3, choosing E:\b\hit.wav for slot
                ' 5 is refused, while choosing D:\a\hit.wav again is accepted. Packages store
                ' files flat by name, so two sources with one name would collide.
                If mstrWave(i) <> ofdOpenWave.FileName And System.IO.Path.GetFileName(mstrWave(i)) = System.IO.Path.GetFileName(ofdOpenWave.FileName) And lstSE.SelectedIndex <> i Then
                    flg = False
                    Exit For
                End If
            Next i
            If flg = True Then
                mstrWave(lstSE.SelectedIndex) = ofdOpenWave.FileName
                ' The row text is the caption plus " - " and the file name only; every other
                ' handler rebuilds rows in this same format.
                lstSE.Items(lstSE.SelectedIndex) = mstrCaption(lstSE.SelectedIndex) & " - " & System.IO.Path.GetFileName(ofdOpenWave.FileName)
            Else
                MsgBox("別々のフォルダに保存されているファイル名が同じWAVEファイルは扱うことができません。", MsgBoxStyle.Exclamation, "エラー")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same selection and uniqueness check as btnChange_Click, started by double-clicking a row;
    ''' the slot is the selected row, not necessarily the row under the mouse.
    ''' </summary>
    Private Sub lstSE_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSE.MouseDoubleClick
        Dim i As Integer
        Dim flg As Boolean

        ofdOpenWave.Filter = "Waveファイル(*.wav)|*.wav"
        If ofdOpenWave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            flg = True
            For i = 0 To mstrWave.GetUpperBound(0)
                If mstrWave(i) <> ofdOpenWave.FileName And System.IO.Path.GetFileName(mstrWave(i)) = System.IO.Path.GetFileName(ofdOpenWave.FileName) And lstSE.SelectedIndex <> i Then
                    flg = False
                    Exit For
                End If
            Next i
            If flg = True Then
                mstrWave(lstSE.SelectedIndex) = ofdOpenWave.FileName
                lstSE.Items(lstSE.SelectedIndex) = mstrCaption(lstSE.SelectedIndex) & " - " & System.IO.Path.GetFileName(ofdOpenWave.FileName)
            Else
                MsgBox("別々のフォルダに保存されているファイル名が同じWAVEファイルは扱うことができません。", MsgBoxStyle.Exclamation, "エラー")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assumes list rows and mstrWave share their count and order, so row i is reset to caption i.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim i As Integer
        For i = 0 To mstrWave.GetUpperBound(0)
            mstrWave(i) = ""
            lstSE.Items(i) = mstrCaption(i)
        Next i
    End Sub
    
    ''' <summary>
    ''' Clears only the selected slot, so playback falls back to the original file under the install
    ''' path.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        mstrWave(lstSE.SelectedIndex) = ""
        lstSE.Items(lstSE.SelectedIndex) = mstrCaption(lstSE.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Walks the CopyGRtoBL table: with entry "41,0", slot 41 receives slot 0's path. An empty
    ''' source also clears the destination.
    ''' </summary>
    Private Sub btnCopyBLGR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyBLGR.Click
        Dim i As Integer
        Dim strWk() As String
        
        For i = 0 To mstrCopyGRBL.GetUpperBound(0)
            ' Entries hold "destination,source"; the string parts are converted to Integer indices
            ' implicitly, so a non-numeric entry throws.
            strWk = mstrCopyGRBL(i).Split(",")
            ' The path is copied as is, and the uniqueness check is not run again; the same full
            ' path in two slots is allowed.
            mstrWave(strWk(0)) = mstrWave(strWk(1))
            ' The row is rebuilt in both cases so a destination emptied by the copy loses its
            ' file-name suffix.
            If mstrWave(strWk(0)) = "" Then
                lstSE.Items(strWk(0)) = mstrCaption(strWk(0))
            Else
                lstSE.Items(strWk(0)) = mstrCaption(strWk(0)) & " - " & System.IO.Path.GetFileName(mstrWave(strWk(0)))
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Walks the CopyBLtoGR table: with entry "0,41", slot 0 receives slot 41's path.
    ''' </summary>
    Private Sub btnCopyGRBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyGRBL.Click
        Dim i As Integer
        Dim strWk() As String
        
        For i = 0 To mstrCopyBLGR.GetUpperBound(0)
            strWk = mstrCopyBLGR(i).Split(",")
            mstrWave(strWk(0)) = mstrWave(strWk(1))
            If mstrWave(strWk(0)) = "" Then
                lstSE.Items(strWk(0)) = mstrCaption(strWk(0))
            Else
                lstSE.Items(strWk(0)) = mstrCaption(strWk(0)) & " - " & System.IO.Path.GetFileName(mstrWave(strWk(0)))
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Packaging starts only after a target zip path is chosen; cancelling the dialog does nothing.
    ''' </summary>
    Private Sub btnMakePackage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakePackage.Click
        sfdSaveZip.Filter = "ZIPファイル(*.zip)|*.zip"
        If sfdSaveZip.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MakePackage(sfdSaveZip.FileName)
        End If
    End Sub


    ''' <summary>
    ''' Loads a file written by btnSave. Each [files] key copyN holds "full path,relative target",
    ''' and the slot is found by matching the target against mstrWrite.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim i As Integer
        Dim j As Integer
        Dim objIni As InitialFile
        Dim strLine As String
        Dim strWk() As String
        ofdOpenIni.Filter = "設定ファイル(*.ini)|*.ini"
        If ofdOpenIni.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' All current choices are cleared first, so slots absent from the loaded file end up
            ' empty.
            For i = 0 To mstrWave.GetUpperBound(0)
                mstrWave(i) = ""
            Next i
            objIni = New InitialFile
            i = 0
            Do
                ' Keys are read from copy0 upward and stop at the first missing one, which matches
                ' btnSave writing them without gaps.
                strLine = objIni.GetInitial(ofdOpenIni.FileName, "files", "copy" & i, "")
                If strLine = "" Then
                    Exit Do
                End If
                strWk = strLine.Split(",")
                ' Array.IndexOf compares exactly, case included, and returns the first matching
                ' slot; a path missing from mstrWrite gives -1.
                j = Array.IndexOf(mstrWrite, strWk(1))
                ' Entries whose target is unknown in the current settings are skipped silently.
                If j >= 0 Then
                    mstrWave(j) = strWk(0)
                End If
                i = i + 1
            Loop
            ' Every row is rebuilt, because the clear above may have emptied slots that were shown
            ' with a file.
            For i = 0 To mstrWave.GetUpperBound(0)
                If mstrWave(i) <> "" Then
                    lstSE.Items(i) = mstrCaption(i) & " - " & System.IO.Path.GetFileName(mstrWave(i))
                Else
                    lstSE.Items(i) = mstrCaption(i)
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Writes one copyN entry per chosen slot as "full path,relative target", numbered from 0
    ''' without gaps; setCount starts at 0 as an Integer default.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim i As Integer
        Dim setCount As Integer
        Dim objIni As InitialFile

        sfdSaveIni.Filter = "設定ファイル(*.ini)|*.ini"
        If sfdSaveIni.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The old file is deleted first; otherwise keys beyond the new count would survive and
            ' btnOpen would read them as further entries.
            If File.Exists(sfdSaveIni.FileName) Then
                File.Delete(sfdSaveIni.FileName)
            End If
            objIni = New InitialFile
            ' If no slot has a replacement, nothing is written and the deleted file is not
            ' recreated.
            For i = 0 To mstrWave.GetUpperBound(0)
                If mstrWave(i) <> "" Then
                    objIni.SetInitial(sfdSaveIni.FileName, "files", "copy" & setCount, mstrWave(i) & "," & mstrWrite(i))
                    setCount = setCount + 1
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Builds the work folder, writes setup.ini and copies each chosen file into it, then zips it
    ''' or falls back to a plain folder beside strPath. The Finally block deletes the work folder in
    ''' both cases.
    ''' </summary>
    Private Sub MakePackage(ByVal strPath As String)
        Dim i As Integer
        Dim setCount As Integer
        Dim objIni As InitialFile
        Dim strWorkPath As String
        Dim intRes As Integer
        
        ' The work folder always sits in the application folder and is shared by every package.
        strWorkPath = Application.StartupPath & "\work"
        System.IO.Directory.CreateDirectory(strWorkPath)
        Try
            objIni = New InitialFile
            ' setCount rises only for slots with a file, so setup.ini keys run copy0, copy1 and so
            ' on with no gaps.
            For i = 0 To mstrWave.GetUpperBound(0)
                If mstrWave(i) <> "" Then
                    ' Only the file name is stored as the source, so the files must lie flat in
                    ' the work folder. This is why btnChange forbids two files with the same name.
                    objIni.SetInitial(strWorkPath & "\setup.ini", "files", "copy" & setCount, System.IO.Path.GetFileName(mstrWave(i)) & "," & mstrWrite(i))
                    ' An existing copy is overwritten, so a file already used by another slot is
                    ' simply copied again.
                    File.Copy(mstrWave(i), strWorkPath & "\" & System.IO.Path.GetFileName(mstrWave(i)), True)
                    setCount = setCount + 1
                End If
            Next i
            If mblnZip = True Then
                ' Quotes are added around both paths so spaces survive. For D:\out\pack.zip the
                ' command line becomes -urq "D:\out\pack.zip" "<startup>\work\" *.
                intRes = frmMain.Zip(0, String.Format("-urq {0} {1} *", """" & strPath & """", """" & strWorkPath & "\"""), "", 0)
            Else
                ' Without the library the result is forced to a non-zero value, taking the same
                ' fallback path as a failed compression.
                intRes = 1
            End If
            If intRes <> 0 Then
                ' On failure the work folder is copied next to the chosen zip path, named after it
                ' without the extension: D:\out\pack.zip gives D:\out\pack. The user is then told
                ' to compress it by hand.
                CopyDirectory(strWorkPath, System.IO.Path.GetDirectoryName(strPath) & "\" & System.IO.Path.GetFileNameWithoutExtension(strPath))
                MsgBox(Path.GetDirectoryName(strPath) & "\" & System.IO.Path.GetFileNameWithoutExtension(strPath) & " 内のファイルを手動で圧縮してください", MsgBoxStyle.Exclamation, "圧縮に失敗しました")
            End If
        Finally
            ' The work folder is removed in every outcome, a failed copy too, so the next package
            ' starts from an empty setup.ini.
            Directory.Delete(strWorkPath, True)
        End Try
    End Sub
    
    ''' <summary>
    ''' Recursively copies every file and subfolder, overwriting files that already exist in the
    ''' destination.
    ''' </summary>
    Public Shared Sub CopyDirectory(ByVal sourceDirName As String, ByVal destDirName As String)
        ' Attributes are copied from the source folder only when the destination is newly created;
        ' an existing folder keeps its own.
        If System.IO.Directory.Exists(destDirName) = False Then
            System.IO.Directory.CreateDirectory(destDirName)
            ' A trailing separator is ensured so that file names can be appended directly:
            ' D:\out\pack becomes D:\out\pack\.
            System.IO.File.SetAttributes(destDirName, _
            System.IO.File.GetAttributes(sourceDirName))
        End If
        
        '末尾が"\"でなければ付加する
        If destDirName(destDirName.Length - 1) _
                <> System.IO.Path.DirectorySeparatorChar Then
            destDirName = destDirName & System.IO.Path.DirectorySeparatorChar
        End If
        
        'sourceDirName内のすべてのファイルをコピーする
        Dim fileName As String
        ' Only the file name is kept from each source path, so each file lands directly under the
        ' destination folder.
        For Each fileName In System.IO.Directory.GetFiles(sourceDirName)
            System.IO.File.Copy(fileName, _
                destDirName + System.IO.Path.GetFileName(fileName), True)
        Next
        
        'sourceDirName内のすべてのディレクトリについて、再帰的にコピーする
        Dim subdirName As String
        ' Each subfolder is copied with the same name under the destination.
        For Each subdirName In System.IO.Directory.GetDirectories(sourceDirName)
            CopyDirectory(subdirName, _
                destDirName + System.IO.Path.GetFileName(subdirName))
        Next
    End Sub

End Class
