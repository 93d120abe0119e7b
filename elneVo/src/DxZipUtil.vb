' Wraps archive creation and extraction behind a class registered under a COM ProgId. DxZip builds
' a zip from a directory with System.IO.Compression, while DxUnZip and validZIPFile call the
' native dunzipVB entry point. The unzip path first resets a shared command structure, status
' block and fixed-size buffer block through initUNZIPCmdStruct, then fills in the file,
' destination and function code, so that initialization must come first. Native return codes index
' the message tables built by InitErrorStrings, and results come back as a Boolean plus the public
' ErrorCode and ErrorText fields. The constructor loads those tables and the option defaults that
' both operations read.
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' The ProgId attribute gives COM clients the name they create this class by; the command
''' structures and buffers are fields, so calls on one instance share them.
''' </summary>
<System.Runtime.InteropServices.ProgId("DxZipUtil_NET.DxZipUtil")> Public Class DxZipUtil

    '#
    '# Some (but not all) Compiled Constants ..
    '#
    Private Const ATTR_ENCRYPT As Integer = 32768
    Private Const ATTR_LFNAME As Integer = 65536
    ''' <summary>
    ''' Operation codes for a command structure's function field; DxZip stores ZIP_ADD (4) there.
    ''' </summary>
    Private Const ZIP_FRESHEN As Short = 1 '#
    Private Const ZIP_DELETE As Short = 2 '#
    Private Const ZIP_UPDATE As Short = 3 '#
    Private Const ZIP_ADD As Short = 4    '#
    Private Const ZIP_MEMTOFILE As Short = 5 '#
    '
    Private Const ZE_MISS As Short = -1 '# Tried to delete or fresh whole archive
    Private Const ZE_OK As Short = 0      '# Success
    Private Const ZE_EOF As Short = 2     '# Unexpected end of zip file
    Private Const ZE_FORM As Short = 3    '# Zip file structure error
    Private Const ZE_MEM As Short = 4     '# Out of memory
    Private Const ZE_LOGIC As Short = 5   '# Internal logic error
    Private Const ZE_BIG As Short = 6     '# Couldn't split entry enough
    Private Const ZE_NOTE As Short = 7    '# Invalid comment format
    Private Const ZE_TEST As Short = 8    '# *** zip files or memory
    Private Const ZE_ABORT As Short = 9   '# aborted due to user i/o
    Private Const ZE_TEMP As Short = 10   '# Failure to create temp file
    Private Const ZE_READ As Short = 11   '# Failure to read input file
    Private Const ZE_NONE As Short = 12   '# Nothing to do!
    Private Const ZE_NAME As Short = 13   '# File to zip is missing
    Private Const ZE_WRITE As Short = 14  '# Output file write failure
    Private Const ZE_CREAT As Short = 15  '# Couldn't create file
    Private Const ZE_PARMS As Short = 16  '# Parameter error
    Private Const ZE_INCOMPLETE As Short = 17 '#
    Private Const ZE_OPEN As Short = 18   '# Input file open failure.

    Private Const ZE_MEDIA As Short = 19    '# Media error detected
    Private Const ZE_MVPARMS As Short = 20  '# Multi-Vol parameter error
    Private Const ZE_MVUSAGE As Short = 21  '# Multi-Vol feature used improperly


    ''' <summary>
    ''' ErrorCode is a String, so numeric codes assigned to it become their text, for example
    ''' retCode 9 becomes "9"; DxUnZip clears both fields at entry, while DxZip only sets them when
    ''' it fails.
    ''' </summary>
    Public ErrorCode As String
    Public ErrorText As String '# Exported Property ErrorText As String

    ''' <summary>
    ''' zi, ucs, vbduzBlk and statusBlk are passed by reference to dunzipVB, so after a call they
    ''' hold whatever the native side left; the init routines reset the buffers and status block
    ''' before reuse.
    ''' </summary>
    Private zi As ZIPINFO
    Private zcs As ZIPCMDSTRUCT

    Private ucs As UNZIPCMDSTRUCT
    Private vbdzBlk As VBDZIPBLOCK
    Private vbduzBlk As VBDUNZIPBLOCK
    Private statusBlk As VBSTATBLK

    ''' <summary>
    ''' The structures are passed ByRef with sequential layout, so the native function reads their
    ''' fields by position in declaration order; the Short result is the code looked up in
    ''' UNZIPerrors.
    ''' </summary>
    Private Declare Function dunzipVB Lib "dunzip32.dll" (
                               ByRef ucs As UNZIPCMDSTRUCT,
                               ByRef vbduzBlk As VBDUNZIPBLOCK,
                               ByRef zi As ZIPINFO,
                               ByRef statBlk As VBSTATBLK) As Short

    ''' <summary>
    ''' A bound of 51 gives indexes 0 through 51; InitErrorStrings fills 0 to 50 of UNZIPerrors and
    ''' 0 to 21 of ZIPerrors, leaving the rest Nothing.
    ''' </summary>
    Private UNZIPerrors(51) As String
    Private ZIPerrors(51) As String

    Private szStatus1 As String
    Private szStatus2 As String



    '
    Private szGlobalDest As String
    Private szTempDir As String
    Private szDefaultViewer As String
    Private szInitialDir As String
    Private szDefaultZIPDir As String
    Private szDefaultSourceDir As String
    Private szLastInputFileDir As String
    ''' <summary>
    ''' A fixed-length string from the compatibility library that holds exactly 260 characters.
    ''' </summary>
    Private szINITemp As New VB6.FixedLengthString(260)
    ''' <summary>
    ''' Option fields set by SetDefaultValues; bSavePaths, bAppendPaths, bLF2CRLF, bOverwriteRO and
    ''' iZIPCompLevel feed the zip and unzip settings, and a Boolean stored into an Integer flag
    ''' field becomes -1 for True and 0 for False.
    ''' </summary>
    Private bOverwriteWarn As Boolean
    Private bDeleteWarn As Boolean
    Private bOverwriteRO As Boolean
    Private bSavePaths As Boolean
    Private bUseTempDir As Boolean
    Private bAppendPaths As Boolean
    Private iZIPCompLevel As Short
    Private bDeleteAfterZIP As Boolean
    Private bLF2CRLF As Boolean
    Private winPosUpLeftX As Short
    Private winPosUpLeftY As Short
    Private bENCRYPT As Boolean
    Private bIncludeSysHide As Boolean
    Private bFormatVolume As Boolean
    Private bLowDensity As Boolean
    Private bPlaceCDFirst As Boolean
    Private bWipeVolume As Boolean
    Private bWipeSubDirs As Boolean
    Private bWipeSysHidden As Boolean

    ''' <summary>
    ''' Creates ZipFile from the directory named by SourceContent and returns True on success.
    ''' SourceContent is expected to end in a backslash, since the wildcard list is built by
    ''' appending "*.*" directly. Any existing ZipFile is removed first, even when the later checks
    ''' fail. An empty SourceContent returns False, and a missing directory returns False with
    ''' ErrorCode "0" and a message. Exceptions from archive creation reach the caller.
    ''' </summary>
    Public Function DxZip(ByRef ZipFile As String,
                      ByRef SourceContent As String) As Boolean

        Dim bResult As Boolean
        ' This local zcs shadows the class field of the same name, so the settings made below
        ' leave the field unchanged.
        Dim zcs As ZIPCMDSTRUCT

        Dim retCode As Short
        Dim tempLong As Integer
        Dim Index As Short

        tempLong = 5119
        '
        On Error Resume Next
        ' Deleting first is needed because ZipFile.CreateFromDirectory throws when the destination
        ' exists; On Error Resume Next ignores a missing file, and On Error GoTo 0 then restores
        ' normal exception flow for the rest of the method.
        Kill(ZipFile)
        On Error GoTo 0
        '
        Call initZIPCmdStruct(zcs)

        vbdzBlk.szZIPFile = ZipFile
        retCode = 0

        DxZip = False

        ' Returns False without touching ErrorCode or ErrorText.
        If (SourceContent = "") Then
            Exit Function
        End If

        '
        '# Copy Uncompressed Files to Zip File..
        '#
        If (Dir(SourceContent, FileAttribute.Directory) = "") Then
            '# there is no directory with that name.
            ErrorCode = 0
            ErrorText = "No valid directory specified: " & SourceContent
        Else
            bDeleteAfterZIP = False

            Dim bDeleteFiles As Boolean = False
            zcs.noDirectoryEntriesFlag = True
            ' With the default bSavePaths True, noDirectoryNamesFlag becomes 0 and recurseFlag -1;
            ' with False the two values swap.
            zcs.noDirectoryNamesFlag = Not bSavePaths
            zcs.recurseFlag = bSavePaths
            zcs.includeSysHiddenFlag = True
            ' Plain assignment replaces the 12 that initZIPCmdStruct built (4 + 8), leaving only
            ' the relative-path bit, value 1.
            zcs.wZipSubOptions = ZSOFlags.ZSO_RELATIVEPATHFLAG
            zcs.deleteOriginalFlag = bDeleteAfterZIP
            ' iZIPCompLevel is 9 after SetDefaultValues, replacing the 8 set during
            ' initialization.
            zcs.compFactor = iZIPCompLevel

            zcs.wMultiVolControl = 0
            zcs.function_Renamed = ZIP_ADD
            zcs.pathForTempFlag = True

            ' Strips one trailing backslash so the path names the directory itself: "C:\data\"
            ' gives "C:\data", while "C:\data" is kept as is.
            vbdzBlk.szTempPath = IIf(Right(SourceContent, 1) = "\", Left(SourceContent, Len(SourceContent) - 1), SourceContent)

            zcs.convertLFtoCRLFFlag = bLF2CRLF

            ' The wildcard is appended straight to the source text, so "C:\data\" gives
            ' "C:\data\*.*"; a path containing a space, such as "C:\my data\", is wrapped in
            ' double quotes as a whole.
            vbdzBlk.szItemList = SourceContent & "*.*"

            If InStr(SourceContent, " ") Then
                vbdzBlk.szItemList = """" & SourceContent & "*.*" & """"
            End If

            statusBlk.hMinorStat = 0
            statusBlk.hMajorStat = 0

            bENCRYPT = False
            zcs.encryptFlag = bENCRYPT
            If (bENCRYPT) Then
                vbdzBlk.szEncryptCode = "ENCRYPT_CODE_PLACEHOLDER"
            End If

            ' The char array is turned back into a String for the directory path;
            ' CreateFromDirectory stores entries relative to that directory and throws on failure,
            ' and with error trapping off such exceptions leave DxZip.
            System.IO.Compression.ZipFile.CreateFromDirectory(New String(vbdzBlk.szTempPath), ZipFile)

            ' retCode is still 0 at this point, so reaching this line means the archive was
            ' created and the method reports success.
            If retCode <> 0 Then
                ErrorCode = retCode
                ErrorText = ZIPerrors(retCode)
            Else
                '# success !!!
                bResult = True
            End If

        End If

        DxZip = bResult
    End Function


    ''' <summary>
    ''' Extracts every member of ZipFile into TargetFolder through dunzipVB and returns True on
    ''' success or on a skipped-operation code. A missing target folder sets ErrorCode "-1" without
    ''' calling the library. Other failures set ErrorCode to the returned code and ErrorText to the
    ''' matching UNZIPerrors entry, which is empty for codes that have no text.
    ''' </summary>
    Public Function DxUnZip(ByRef TargetFolder As String,
                            ByRef ZipFile As String) As Boolean

        Dim bResult As Boolean
        Dim retCode As Short
        Dim WildFileSpec As String

        '#
        '# Punto de entrada
        '#
        ErrorCode = ""
        ErrorText = ""
        '#
        Call initUNZIPCmdStruct(ucs)
        '#
        WildFileSpec = "*.*"
        '#
        If Not System.IO.Directory.Exists(TargetFolder) Then
            '# there is no directory with that name.
            ErrorCode = "-1"
            ErrorText = "No valid TargetFolder specified: " & TargetFolder
        Else

            ' Each string goes into a null-padded array of exactly the SizeConst length that
            ' ByValArray marshaling needs; paths longer than 259 characters are cut to fit.
            vbduzBlk.szZIPFile = ToFixedChars(ZipFile, 260) '#1
            ' The default bAppendPaths True gives noDirectoryNamesFlag 0, so stored folder names
            ' are kept on extraction.
            ucs.noDirectoryNamesFlag = Not bAppendPaths
            ucs.overWriteFlag = True
            ucs.bLF2CRLFFlag = bLF2CRLF
            vbduzBlk.szDestination = ToFixedChars(TargetFolder, 260)  '#3
            statusBlk.hMinorStat = 0
            statusBlk.hMajorStat = 0
            vbduzBlk.szFileSpec = ToFixedChars(WildFileSpec, 5120) '#2

            ' Function code 8 asks for extraction, replacing the UNZIP_FILETOMEM default set
            ' during initialization.
            ucs.function_Renamed = UnZipFunctions.UNZIP_EXTRACT

            ucs.decryptFlag = False
            '#
            retCode = dunzipVB(ucs, vbduzBlk, zi, statusBlk)
            '#
            If retCode = 49 Then retCode = 0
            '#check retCode
            If retCode <> 0 Then
                ErrorCode = retCode
                ErrorText = UNZIPerrors(retCode)
            Else
                bResult = True
            End If
        End If

        DxUnZip = bResult

    End Function

    ' Copies the text into a null-padded array of the size the marshaled block declares.
    Private Function ToFixedChars(ByVal s As String, ByVal size As Integer) As Char()
        Dim buf(size - 1) As Char
        ' At most size - 1 characters are copied, so at least one trailing null remains; "abc"
        ' with size 5 gives a, b, c, null, null, and Nothing yields all nulls.
        If s IsNot Nothing Then s.CopyTo(0, buf, 0, Math.Min(s.Length, size - 1))
        Return buf
    End Function

    ''' <summary>
    ''' Fills the two message tables so a native return code can be used directly as an index; codes
    ''' with no known message map to an empty string. For example, DxUnZip getting 29 reports "Error
    ''' opening archive".
    ''' </summary>
    Private Sub InitErrorStrings()
        '#
        '# Initialize Error Strings
        '#
        UNZIPerrors(0) = ""                               '#        UE_OK		'# =0  Success
        UNZIPerrors(1) = ""
        UNZIPerrors(2) = "Unexpected end of zip file"     '#        UE_EOF		'# =2  Unexpected end of zip file
        UNZIPerrors(3) = "Zip file structure invalid"     '#        UE_STRUCT		'# =3  Zip file structure error
        UNZIPerrors(4) = "Out of memory"                  '#        UE_MEM1		'# =4  Out of memory
        UNZIPerrors(5) = "Out of memory"                  '#        UE_MEM2		'# =5  Internal logic error
        UNZIPerrors(6) = ""
        UNZIPerrors(7) = ""
        UNZIPerrors(8) = ""
        UNZIPerrors(9) = "File not found"                 '#        UE_NOFILE		'# =9  Zip file(s) not found
        UNZIPerrors(10) = ""
        UNZIPerrors(11) = "No files to test, UNZIP_EXTRACT, etc." '#        UE_BORED		'# =11
        UNZIPerrors(12) = ""
        UNZIPerrors(13) = ""
        UNZIPerrors(14) = ""
        UNZIPerrors(15) = ""
        UNZIPerrors(16) = ""
        UNZIPerrors(17) = ""
        UNZIPerrors(18) = ""
        UNZIPerrors(19) = ""
        UNZIPerrors(20) = ""
        UNZIPerrors(21) = ""
        UNZIPerrors(22) = ""
        UNZIPerrors(23) = ""
        UNZIPerrors(24) = ""
        UNZIPerrors(25) = "Index out of bounds"
        UNZIPerrors(26) = ""
        UNZIPerrors(27) = ""
        UNZIPerrors(28) = "Error creating output file"
        UNZIPerrors(29) = "Error opening archive"
        UNZIPerrors(30) = ""
        UNZIPerrors(31) = ""
        UNZIPerrors(32) = ""
        UNZIPerrors(33) = ""
        UNZIPerrors(34) = ""
        UNZIPerrors(35) = ""
        UNZIPerrors(36) = ""
        UNZIPerrors(37) = ""
        UNZIPerrors(38) = ""
        UNZIPerrors(39) = "Bad CRC"
        UNZIPerrors(40) = "Application cancelled operation"
        UNZIPerrors(41) = "File skipped, encrypted"
        UNZIPerrors(42) = "File skipped, unknown compression method"
        UNZIPerrors(43) = ""
        UNZIPerrors(44) = "Bad or missing decrypt code"
        UNZIPerrors(45) = "Busy, can't enter now"
        UNZIPerrors(46) = "Can't UNZIP_EXTRACT a Volume ID item"
        UNZIPerrors(47) = "Command syntax error"
        UNZIPerrors(48) = "Operation cancelled"
        UNZIPerrors(49) = "Operation skipped"
        UNZIPerrors(50) = "Disk full"
        '
        '#
        '# Initialize Error Strings
        '#
        ZIPerrors(0) = ""
        ZIPerrors(1) = "Busy, can't enter now"            '#        ZE_BUSY		'# =First zipVB() call when reentering ZIP process
        ZIPerrors(2) = "Unexpected end of zip file"       '#        ZE_EOF		'# =2  Unexpected end of zip file
        ZIPerrors(3) = "Zip file structure invalid"       '#        ZE_FORM		'# =3  Zip file structure error
        ZIPerrors(4) = "Out of memory"                    '#        ZE_MEM		'# =4  Out of memory
        ZIPerrors(5) = "Internal logic error"              '#        ZE_LOGIC		'# =5  Internal logic error
        ZIPerrors(6) = "Entry too big to split"           '#        ZE_BIG		'# =6  Couldn't split entry enough
        ZIPerrors(7) = "Invalid comment format"           '#        ZE_NOTE		'# =7  Invalid comment format
        ZIPerrors(8) = "Zip file invalid or insufficient memory" '#        ZE_TEST		'# =8  *** zip files or memory
        ZIPerrors(9) = "Application cancelled operation"  '#        ZE_ABORT		'# =9  aborted due to user i/o
        ZIPerrors(10) = "Temporary file failure"          '#        ZE_TEMP		'# =10  Failure to create temp file
        ZIPerrors(11) = "Input file read failure"         '#        ZE_READ		'# =11  Failure to read input file
        ZIPerrors(12) = "Nothing to do!"                  '#        ZE_NONE		'# =12  Nothing to do!
        ZIPerrors(13) = "Missing or empty zip file"       '#        ZE_NAME		'# =13  File to zip is missing
        ZIPerrors(14) = "Output file write failure, possible disk full" '#        ZE_WRITE		'# =14  Output file write failure
        ZIPerrors(15) = "Could not create output file"    '#        ZE_CREAT		'# =15  Couldn't create file
        ZIPerrors(16) = "Invalid control parameters"      '#        ZE_PARMS		'# Control parameter error
        ZIPerrors(17) = "Could not complete operation"    '#						'# =17
        ZIPerrors(18) = "File not found or no read permission" '#        ZE_OPEN		'# File open error
        ZIPerrors(19) = "Media Error"                     '#        ZE_MEDIA		'# =19  Media error detected
        ZIPerrors(20) = "Invalid Multi-Volume control parameters" '#        ZE_MVPARMS	'# =20  Multi-Vol parameter error
        ZIPerrors(21) = "Improper usage of Multi-Volume Zip file" '#        ZE_MVUSAGE	'# =21  Multi-Vol feature used improperly
        '
    End Sub
    '
    Private Sub initUNZIPCmdStruct(ByRef ucs As UNZIPCMDSTRUCT)
        '#
        '
        ucs.unzipStructSize = Len(ucs)

        ucs.function_Renamed = UnZipFunctions.UNZIP_FILETOMEM
        ucs.lpszZIPFile = 0                                '#1
        ucs.zInfo = 0        ' &zi
        ucs.lpszFilespec = 0                               '#2
        ucs.Index = -1
        ucs.lpszDestination = 0                            '#3
        ucs.freshenFlag = 0
        ucs.updateFlag = 0
        ucs.overWriteFlag = 0
        ucs.quietFlag = 0
        ucs.testFlag = 0
        ' Both start as True, stored as -1; DxUnZip then replaces noDirectoryNamesFlag from
        ' bAppendPaths.
        ucs.noDirectoryNamesFlag = True
        ucs.recurseFlag = True
        ucs.lpMinorStatus = 0
        ucs.lpMinorUserData = 0
        ucs.lpMajorStatus = 0
        ucs.lpMajorUserData = 0
        ucs.returnCount = 0
        ucs.lpszReturnString = 0
        ucs.bDiagnostic = 0
        ucs.bLF2CRLFFlag = 0
        ucs.decryptFlag = 0
        ucs.lpszDecryptCode = 0
        ucs.lpMessageDisplay = 0
        ucs.lpMessageDisplayData = 0


        '#
        '# VBUnzip Specific
        '#
        ucs.wUnzipSubOptions = USOFlags.USO_MINORCANCEL   '#2

        If bOverwriteRO Then ucs.wUnzipSubOptions = ucs.wUnzipSubOptions + USOFlags.USO_OVERWRITE_RO

        '# ..Must Always be initialized ...

        ucs.lResv1 = 0
        ucs.lResv2 = 0
        ucs.lpRenameProc = 0
        ucs.lpRenameUserData = 0
        '# ..Must Always be initialized ...

        ucs.lpszExtProgTitle = 0

        ucs.lpMemBlock = 0
        ucs.lMemBlockSize = 0
        ucs.lStartingOffset = 0

        statusBlk.hMinorStat = 0
        statusBlk.hMajorStat = 0
        statusBlk.hResv1 = 0
        statusBlk.hResv2 = 0

        ' Every buffer is rebuilt at its full declared size so the block always marshals; empty
        ' text gives an all-null array.
        vbduzBlk.szZIPFile = ToFixedChars("", 260)         '#$10=1
        vbduzBlk.szFileSpec = ToFixedChars("", 5120)       '#$10=2
        vbduzBlk.szDestination = ToFixedChars("", 260)     '#$10=3
        vbduzBlk.szReturnString = ToFixedChars("", 2048)
        vbduzBlk.szDecryptCode = ToFixedChars("", 66)
        vbduzBlk.szExtProgTitle = ToFixedChars("DynaZIP UnZIP Status", 260)


        '#
        '# ..Must Always be initialized ...
        ucs.lResv1 = 0
        ucs.lResv2 = 0
        ucs.lpRenameProc = 0
        ucs.lpRenameUserData = 0
        '# ..Must Always be initialized ...
        ucs.lpszExtProgTitle = 0

        ucs.lpMemBlock = 0
        ucs.lMemBlockSize = 0
        ucs.lStartingOffset = 0

        ' Addition gives the right mask only because these bits are not already set; with the
        ' earlier 2 (and possibly 1) the total is 14 or 15.
        ucs.wUnzipSubOptions = ucs.wUnzipSubOptions + USOFlags.USO_EXTERNALPROG + _
                                                       USOFlags.USO_EXTPROGCANCEL

    End Sub

    ''' <summary>
    ''' Clears the multi-volume control word on the given structure.
    ''' </summary>
    Private Sub initZCSMultiVol(ByRef zcs As ZIPCMDSTRUCT)
        zcs.wMultiVolControl = 0
    End Sub

    ''' <summary>
    ''' Sets every field of the given zip command structure to a default and also clears the shared
    ''' statusBlk and vbdzBlk. Pointer fields are set to 0, the function code to 6 and the
    ''' compression factor to 8, and the sub-options end at 12 from the bits 4 and 8. DxZip
    ''' overwrites several of these afterward.
    ''' </summary>
    Private Sub initZIPCmdStruct(ByRef zcs As ZIPCMDSTRUCT)

        '#
        '# Database INI Entries ..
        '#
        zcs.zipStructSize = Len(zcs)

        zcs.function_Renamed = 6
        zcs.bDiagnostic = 0
        zcs.lpszZIPFile = 0     '# &zipFile
        zcs.lpszItemList = 0      '# & szFiles

        zcs.lpMajorStatus = 0   ' & szStatus1
        zcs.lpMajorUserData = 0
        zcs.lpMinorStatus = 0   ' & szStatus2
        zcs.lpMinorUserData = 0
        zcs.dosifyFlag = 0

        zcs.recurseFlag = 0
        zcs.compFactor = 8      '# 8
        zcs.quietFlag = 0
        zcs.pathForTempFlag = 0
        zcs.lpszTempPath = 0    '& szTempDir
        zcs.dontCompressTheseSuffixesFlag = 0
        zcs.lpszStoreSuffixes = 0 '& vbdzBlk.szStoreSuffixes
        zcs.FixFlag = 0
        zcs.fixHarderFlag = 0
        zcs.includeVolumeFlag = 0
        zcs.deleteOriginalFlag = 0
        zcs.growExistingFlag = 0
        zcs.noDirectoryNamesFlag = 0
        zcs.convertLFtoCRLFFlag = 0
        zcs.addCommentFlag = 0
        zcs.lpszComment = 0
        zcs.afterDateFlag = 0
        zcs.lpszDate = 0
        zcs.oldAsLatestFlag = 0
        zcs.includeOnlyFollowingFlag = 0
        zcs.lpszIncludeFollowing = 0
        zcs.noDirectoryEntriesFlag = 0
        zcs.includeSysHiddenFlag = 0
        zcs.excludeFollowingFlag = 0
        zcs.lpszExcludeFollowing = 0
        zcs.encryptFlag = 0
        zcs.lpszEncryptCode = 0

        zcs.lpMessageDisplay = 0
        zcs.lpMessageDisplayData = 0

        zcs.wMultiVolControl = 0

        '# 
        '# VBZip Specific
        '# 
        zcs.wZipSubOptions = 0

        zcs.lResv1 = 0
        zcs.lResv2 = 0
        zcs.lpRenameProc = 0
        zcs.lpRenameUserData = 0
        zcs.lpszExtProgTitle = 0
        zcs.lpMemBlock = 0
        zcs.lMemBlockSize = 0

        statusBlk.hMinorStat = 0
        statusBlk.hMajorStat = 0
        statusBlk.hResv1 = 0
        statusBlk.hResv2 = 0

        ' A String assigned to these Char() fields becomes a character array of the string's own
        ' length, so "" gives an empty array.
        vbdzBlk.szZIPFile = ""                             '#$260B
        vbdzBlk.szItemList = ""    '# 5120B
        vbdzBlk.szTempPath = ""                            '# 260B
        vbdzBlk.szComment = ""     '# 2048B
        vbdzBlk.szDate = ""                                '# 7B
        vbdzBlk.szIncludeFollowing = ""                    '# 2048B
        vbdzBlk.szExcludeFollowing = ""                    '# 2048B
        vbdzBlk.szStoreSuffixes = ""                       '# 1024B
        vbdzBlk.szEncryptCode = "" '# 66B
        vbdzBlk.szExtProgTitle = "DynaZIP ZIP Status" '# 260B

        zcs.lResv1 = 0
        zcs.lResv2 = 0
        zcs.lpRenameProc = 0
        zcs.lpRenameUserData = 0
        '# ..Must Always be initialized ...
        zcs.lpszExtProgTitle = 0
        zcs.lpMemBlock = 0
        zcs.lMemBlockSize = 0

        zcs.wZipSubOptions = zcs.wZipSubOptions + ZSOFlags.ZSO_EXTERNALPROG + _
                                                   ZSOFlags.ZSO_EXTPROGCANCEL

    End Sub

    ''' <summary>
    ''' Restores every option field to its default; the constructor calls it, and it can be called
    ''' again to undo changed settings. Compression level is 9, and bSavePaths and bAppendPaths are
    ''' True, so zipping recurses and extraction keeps folder names. bOverwriteRO False makes
    ''' initUNZIPCmdStruct leave out the read-only overwrite bit.
    ''' </summary>
    Public Sub SetDefaultValues()
        '#
        Dim MyDir As String
        '#
        '# Default INI Keys
        '#

        szGlobalDest = ""
        szTempDir = "\"
        szDefaultViewer = "notepad.exe"
        szInitialDir = ""
        szDefaultZIPDir = ""
        szDefaultSourceDir = ""
        szLastInputFileDir = ""
        bOverwriteWarn = True  '#True
        bDeleteWarn = False
        bOverwriteRO = False
        bSavePaths = True  '#True
        bUseTempDir = False
        bAppendPaths = True  '#True
        iZIPCompLevel = 9
        bDeleteAfterZIP = False
        bLF2CRLF = False
        bENCRYPT = False
        bFormatVolume = False
        bLowDensity = False
        bWipeVolume = False
        bWipeSubDirs = False
        bWipeSysHidden = False
        bPlaceCDFirst = False
        winPosUpLeftX = 0
        winPosUpLeftY = 0

    End Sub

    ''' <summary>
    ''' Replaces every "/" with "\" and then turns everything from the first null character to the
    ''' end into nulls. The parameter is ByRef and Mid assignment edits it in place, so the caller's
    ''' variable changes along with the result. Example: "a/b/c" becomes "a\b\c"; "x/y" followed by
    ''' a null and "zz" becomes "x\y" followed by three nulls.
    ''' </summary>
    Function SlashesToBackSlashes(ByRef szString As String) As String
        '#
        '# Convert / to \
        '#
        Dim Index As Short

        '# This InStr could be combined with the Loop
        '# But this does it all at once.
        Index = InStr(szString, "/")


        Do While Index
            '#
            Mid(szString, Index, 1) = "\"
            '#
            Index = InStr(Index, szString, "/")
            '#
        Loop
        '#
        '# Convert Nulls..
        '#
        Index = InStr(szString, Chr(0))
        ' Once the first null is found, each later position up to Len is overwritten with a null,
        ' so text after a terminator is blanked.
        Do While (Index <> 0 And (Index <= Len(szString)))
            Mid(szString, Index, 1) = Chr(0)
            Index = Index + 1
        Loop

        SlashesToBackSlashes = szString
        '#
    End Function

    ''' <summary>
    ''' Returns True only when dunzipVB, asked to count all members, returns 0; an empty name
    ''' returns False without calling it. It uses a local command structure but the shared vbduzBlk,
    ''' zi and statusBlk, so it resets the unzip buffers that DxUnZip also fills.
    ''' </summary>
    Public Function validZIPFile(ByRef TestFile As String) As Boolean
        '#
        Dim bResult As Boolean
        Dim retCode As Short
        Dim ucs As UNZIPCMDSTRUCT


        '#
        If TestFile = "" Then
            Exit Function
        End If
        '#****************************************************
        Call initUNZIPCmdStruct(ucs)
        vbduzBlk.szZIPFile = ToFixedChars(TestFile, 260)
        ucs.function_Renamed = UnZipFunctions.UNZIP_COUNTALLZIPMEMBERS
        '#
        '# List The Files in the Selected ZIP Archive
        '#
        retCode = dunzipVB(ucs, vbduzBlk, zi, statusBlk)
        '#
        If (retCode = 0) Then
            validZIPFile = True
        End If

    End Function

    ''' <summary>
    ''' Error tables are loaded first and then the defaults, so both are in place before DxZip or
    ''' DxUnZip read them.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        InitErrorStrings()
        SetDefaultValues()

    End Sub
    ''' <summary>
    ''' A public parameterless constructor, which COM creation through the ProgId relies on.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

#Region "Constants"

    ''' <summary>
    ''' Single-bit values, so adding them equals a bitwise Or as long as no bit is added twice;
    ''' MV_USEMULTI has no S suffix, so it is the Integer 32768.
    ''' </summary>
    Enum MultiVolControl
        MV_FORMAT = &H1S
        MV_LOWDENSE = &H2S
        MV_WIPE = &H100S
        MV_SUBDIR = &H200S
        MV_SYSHIDE = &H400S
        MV_CDFIRST = &H1000S
        MV_USEMULTI = &H8000
    End Enum
    '#
    Enum USOFlags
        USO_OVERWRITE_RO = &H1S
        USO_MINORCANCEL = &H2S
        USO_EXTERNALPROG = &H4S
        USO_EXTPROGCANCEL = &H8S
        USO_IGNORELONGNAMES = &H10S
        USO_MANGLELONGNAMES = &H20S
    End Enum
    '#
    Enum UnZipFunctions
        UNZIP_COUNTALLZIPMEMBERS = 1   '#'# Count All Zip Archive Members
        UNZIP_GETNEXTZIPINFO = 2   '#'# Get Next Zip Info Element
        UNZIP_COUNTNAMEDZIPMEMBERS = 3   '#'# Count Matching Zip Archive Members
        UNZIP_GETNEXTNAMEDZIPINFO = 4   '#'# Get Next Matching Zip Info Element
        UNZIP_GETCOMMENTSIZE = 5   '#'# Not Currently Supported
        UNZIP_GETCOMMENT = 6   '#
        UNZIP_GETINDEXEDZIPINFO = 7   '#'# Get Indexed Zip Info Element
        UNZIP_EXTRACT = 8   '#
        UNZIP_FILETOMEM = 9   '#
    End Enum
    '#
    Enum ZipErrorCodes
        UE_OK = 0   '#
        UE_EOF = 2    '# Unexpected end of zip file
        UE_STRUCT = 3   '# Zip file structure invalid
        UE_MEM1 = 4   '# Out of memory
        UE_MEM2 = 5   '# Internal logic error
        UE_NOFILE = 9   '# File not found
        UE_BORED = 11  '# No files to test, UNZIP_EXTRACT, etc.
        UE_SAMEVOL = 12  '# Source and target Volume Labels the same
        UE_INDEX = 25  '# Index out of bounds.
        UE_OUTPUT = 28   '# Error creating output file
        UE_OPEN = 29   '# Error opening archive
        UE_BADCRC = 39   '#
        UE_ENCRYPT = 41   '#
        UE_UNKNOWN = 42   '#
        UE_NOVOL = 46  '# No write access to VolID file
        UE_CMDERR = 47   '# Command syntax error or invalid parameter(s)
        UE_CANCEL = 48   '# Operation cancelled
        UE_SKIP = 49   '# Operation skipped
        UE_DISKFULL = 50   '# Disk full and UEF_ABORT not specified
    End Enum
    '
    Enum ZSOFlags
        ZSO_RELATIVEPATHFLAG = &H1S
        ZSO_MINORCANCEL = &H2S
        ZSO_EXTERNALPROG = &H4S
        ZSO_EXTPROGCANCEL = &H8S
        ZSO_IGNORELONGNAMES = &H10S
        ZSO_MANGLELONGNAMES = &H20S
    End Enum

#End Region

#Region "Structures"


    '
    Private Structure VBDZIPBLOCK
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)>
        Public szZIPFile() As Char              '# 260B
        <VBFixedString(5120), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5120)>
        Public szItemList() As Char        '# 5120B
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)>
        Public szTempPath() As Char             '# 260B
        <VBFixedString(2048), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2048)>
        Public szComment() As Char         '# 2048B
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
        Public szDate() As Char                 '# 7B
        <VBFixedString(2048), System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2048)>
        Public szIncludeFollowing() As Char '# 2048B
        <VBFixedString(2048), System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2048)>
        Public szExcludeFollowing() As Char '# 2048B
        <VBFixedString(1024), System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1024)>
        Public szStoreSuffixes() As Char    '# 1024B
        <VBFixedString(66), System.Runtime.InteropServices.MarshalAs(
            System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=66)>
        Public szEncryptCode() As Char      '# 66B
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)>
        Public szExtProgTitle() As Char          '# 260B
    End Structure

    ''' <summary>
    ''' Fields are laid out in declaration order, with pointers held as 32-bit Integer values and
    ''' every flag an Integer except the two Short option words, so zipStructSize taken with Len
    ''' reflects this exact sequence.
    ''' </summary>
    Private Structure ZIPCMDSTRUCT
        Dim zipStructSize As Integer
        Dim function_Renamed As Integer
        Dim lpszZIPFile As Integer '# LPSTR lpszZipFile
        Dim lpszItemList As Integer '# &szFiles
        Dim lpMajorStatus As Integer
        Dim lpMajorUserData As Integer
        Dim lpMinorStatus As Integer
        Dim lpMinorUserData As Integer
        Dim dosifyFlag As Integer
        Dim recurseFlag As Integer
        Dim compFactor As Integer
        Dim quietFlag As Integer
        Dim pathForTempFlag As Integer
        Dim lpszTempPath As Integer
        Dim FixFlag As Integer
        Dim fixHarderFlag As Integer
        Dim includeVolumeFlag As Integer
        Dim deleteOriginalFlag As Integer
        Dim growExistingFlag As Integer
        Dim noDirectoryNamesFlag As Integer
        Dim convertLFtoCRLFFlag As Integer
        Dim addCommentFlag As Integer '# Process Ignore Comment Flag
        Dim lpszComment As Integer '# &vbdzBlk.szComment
        Dim afterDateFlag As Integer
        Dim lpszDate As Integer '# &vbdzBlk.szDate
        Dim oldAsLatestFlag As Integer
        Dim includeOnlyFollowingFlag As Integer
        Dim lpszIncludeFollowing As Integer '# &vbdzBlk.szIncludeFollowing
        Dim excludeFollowingFlag As Integer
        Dim lpszExcludeFollowing As Integer '# &vbdzBlk.szExcludeFollowing
        Dim noDirectoryEntriesFlag As Integer
        Dim includeSysHiddenFlag As Integer
        Dim dontCompressTheseSuffixesFlag As Integer
        Dim lpszStoreSuffixes As Integer '# &vbdzBlk.szStoreSuffixes
        Dim bDiagnostic As Integer
        Dim encryptFlag As Integer '# True
        Dim lpszEncryptCode As Integer '#&vbdzBlk.szEncryptCode
        Dim lpMessageDisplay As Integer '# 0
        Dim lpMessageDisplayData As Integer '# 0

        Dim wMultiVolControl As Short
        Dim wZipSubOptions As Short

        Dim lResv1 As Integer
        Dim lResv2 As Integer
        Dim lpRenameProc As Integer
        Dim lpRenameUserData As Integer
        Dim lpszExtProgTitle As Integer
        Dim lpMemBlock As Integer
        Dim lMemBlockSize As Integer

    End Structure
    '
    Private Structure VBSTATBLK
        Dim hMinorStat As Integer
        Dim hMajorStat As Integer
        Dim hResv1 As Integer
        Dim hResv2 As Integer
    End Structure

    ''' <summary>
    ''' Passed as the second dunzipVB argument; DxUnZip fills szZIPFile, szFileSpec and
    ''' szDestination, and validZIPFile fills only szZIPFile.
    ''' </summary>
    Private Structure VBDUNZIPBLOCK
        '# String Variables
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)>
        Public szZIPFile() As Char              '# 260B
        <VBFixedString(5120), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5120)>
        Public szFileSpec() As Char        '# 5120B
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)>
        Public szDestination() As Char          '# 260B
        <VBFixedString(2048), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2048)>
        Public szReturnString() As Char    '# 2048B
        <VBFixedString(66), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=66)>
        Public szDecryptCode() As Char          '# 66B
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)>
        Public szExtProgTitle() As Char          '# 260B
    End Structure

    Private Structure UNZIPCMDSTRUCT
        '# VB applications will not have any references to this structure
        '# other than to initialize it to all zeroes and to set the 
        '# three flags we need to force all dialog boxes off.
        Dim unzipStructSize As Integer
        Dim function_Renamed As Integer
        Dim lpszZIPFile As Integer '#szZIPFile'#  LPSTR lpszZipFile  
        Dim zInfo As Integer 'As zipinfo
        Dim lpszFilespec As Integer '# & szFileSpec  '#'# LPSTR lpszFilespec  
        Dim Index As Integer '# dcsr.target  '#'# int index   
        Dim lpszDestination As Integer '#szDestination '#'# LPSTR lpszDestination  
        Dim freshenFlag As Integer
        Dim updateFlag As Integer
        Dim overWriteFlag As Integer
        Dim quietFlag As Integer    '#TRUE
        Dim testFlag As Integer
        Dim noDirectoryNamesFlag As Integer
        Dim recurseFlag As Integer  '# TRUE
        Dim noDirectoryItemsFlag As Integer
        Dim lpMinorStatus As Integer
        Dim lpMinorUserData As Integer    '# Added before release ..
        Dim lpMajorStatus As Integer
        Dim lpMajorUserData As Integer    '# Added before release ..
        Dim returnCount As Integer
        Dim lpszReturnString As Integer '# & szReturnString
        Dim bDiagnostic As Integer
        Dim bLF2CRLFFlag As Integer
        Dim decryptFlag As Integer '# True or False  '# dcsr.DecryptFlag  
        Dim lpszDecryptCode As Integer '# szDecryptCode    '#as LPSTR lpszDecryptCode  
        Dim lpMessageDisplay As Integer '#         FP  to User Display Function  
        Dim lpMessageDisplayData As Integer '#         FP to User Data Area  

        '# Begin of DynaZIP Version 2.XX Extensions 
        Dim wUnzipSubOptions As Short '# &H8000 0000 -> &H0000 8000  
        '# End Version 2.00 changes 
        '# Begin of DynaZIP Version 2.XX Extensions 
        Dim lResv1 As Integer
        Dim lResv2 As Integer
        Dim lpRenameProc As Integer
        Dim lpRenameUserData As Integer
        '# End Version 2.00 changes 
        Dim lpszExtProgTitle As Integer '# szExtProgTitle  '#  LPSTR lpszExtProgTitle ;END Structure 
        '# USED FOR MEMORY MODULE Operations ...
        Dim lpMemBlock As Integer
        Dim lMemBlockSize As Integer
        Dim lStartingOffset As Integer
    End Structure
    '
    Private Structure ZIPINFO
        Dim Index As Short
        Dim oSize As Integer
        Dim cSize As Integer
        Dim cMethod As Short
        Dim cOption As Short
        Dim cPathType As Short '# 1=Rel,2=Abs
        Dim crc_32 As Integer
        <VBFixedString(18), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)>
        Public szDateTime() As Char        '#
        <VBFixedString(260), System.Runtime.InteropServices.MarshalAs(
           System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)>
        Public szFileName() As Char        '# 
        Dim Attr As Integer '# FileAttribute  
        Dim lziResv1 As Integer
        Dim lziResv2 As Integer
    End Structure

#End Region

End Class
