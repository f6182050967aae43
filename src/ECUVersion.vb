''' <summary>
''' Collects the identification bytes that an ECU read delivers one at a time, and uses them to
''' classify the ECU and build its memory layout. Each byte arrives through RegisterVerByte under a
''' negative VerMsgType code. FinishedSSMVersion then turns the collected ID bytes into strEcuType,
''' strDescription and iParamDef, and DeclareESLECU may promote a stock type to its ELRALIX form.
''' CreateMemoryMap then adds pages to ECUHardware.Memory and sets bMemoryMapInitialised. From then
''' on a repeat read (ResetSSMRead, RegisterVerByte, FinishedSSMVersion or VerifyMatchingECU) goes
''' into the Verify* fields, so it is compared against the first read and never overwrites it.
''' </summary>
Public Class ECUVersion
    ' These variables are used in the first Firmware Reading operation to determine the ELRALIX Firmware version
    ' and the ID. Note the we don't bother storing the JECS_ECU_ID because once we've determined what
    ' JECS AMC and ID we have, we throw it away and use the parameter database to tell us what to look for
    Private SSMVersion() As Byte
    ''' <summary>
    ''' Count of ID bytes stored so far. It is also the length that decoding and comparison use, and
    ''' RegisterVerByte keeps it at or below the array size (49 after New).
    ''' </summary>
    Private SSMVerPtr As Integer
    ''' <summary>
    ''' Bytes are only appended while this is VST_ReadyToRead. FinishedSSMVersion sets VST_Complete,
    ''' which stops further appends and makes GetSSMVersionString report a value.
    ''' </summary>
    Private SSMVerStatus As VerStatusType = VerStatusType.VST_NotInitialised

    ''' <summary>
    ''' Each read value has a paired b-flag recording that it arrived, because zero is a valid byte
    ''' and cannot mark "not read".
    ''' </summary>
    Private ELRALIXMajorVersion As Byte
    Private ELRALIXMinorVersion As Byte
    Private bELRALIXMajorSet As Boolean = False
    Private bELRALIXMinorSet As Boolean = False
    Private ELRALIXFirmwareVersion As Byte
    Private bELRALIXFirmwareVersion As Boolean = False
    Private ELRALIXMaflessMode As Byte
    Private bELRALIXMaflessMode As Boolean = False
    ''' <summary>
    ''' Twelve serial bytes (indices 0 to 11, sized in New), each with its own received flag,
    ''' checked by IsELRALIXSerialNumberValid and VerifyMatchingECU.
    ''' </summary>
    Private ELRALIXSerialNoData() As Byte
    Private bELRALIXSerialNoData() As Boolean

    ' The following variables are used to validate the ELRALIX version etc when a re-read occurs.  Having same values in
    ' these variables as the originals indicates that the settings for this ECU have not been changed since last read
    ' Otherwise data will get overlaid whilst using common memory map preventing complete re-read of ECU
    Private VerifySSMVersion() As Byte
    ''' <summary>
    ''' Same role as SSMVerPtr, but for the repeat read. VerifyMatchingECU and FinishedSSMVersion
    ''' require it to equal SSMVerPtr.
    ''' </summary>
    Private VerifySSMVerPtr As Integer
    Private VerifySSMVerStatus As VerStatusType = VerStatusType.VST_NotInitialised
    Private VerifyELRALIXMajorVersion As Byte
    Private VerifyELRALIXMinorVersion As Byte
    Private bVerifyELRALIXMajorSet As Boolean = False
    Private bVerifyELRALIXMinorSet As Boolean = False
    Private VerifyELRALIXFirmwareVersion As Byte
    Private bVerifyELRALIXFirmwareVersion As Boolean = False
    Private VerifyELRALIXSerialNoData() As Byte
    Private bVerifyELRALIXSerialNoData() As Boolean
    Private VerifyELRALIXMaflessMode As Byte
    Private bVerifyELRALIXMaflessMode As Boolean = False

    ''' <summary>
    ''' Written only while no memory map exists, so a repeat read leaves these bytes as first
    ''' received.
    ''' </summary>
    Private ELRALIXUpgradeBytes() As Byte
    Private bELRALIXUpgradeBytes() As Boolean
    ''' <summary>
    ''' Five ID bytes taken only on the first read, each with its own received flag.
    ''' </summary>
    Private JECSFiveByte() As Byte
    Private bJECSFiveByte() As Boolean
    ''' <summary>
    ''' The boost scale byte itself goes to ECUHardware.BoostScale, and only its arrival is tracked
    ''' here.
    ''' </summary>
    Private bELRALIXBoostScaleRead As Boolean = False
    ''' <summary>
    ''' Unlike most fields, this is overwritten on every read, before or after map initialisation.
    ''' IsPINRequired therefore sees the latest value.
    ''' </summary>
    Private ELRALIXPinEnabled As Byte
    Private bELRALIXPinEnabled As Boolean = False
    Private bPinResult As Boolean = False
    Private PinResult As Byte
    ''' <summary>
    ''' Zero-based map index as read from the ECU. GetMapNumber reports it one-based.
    ''' </summary>
    Private ELRALIXCurrentMap As Byte
    Private bELRALIXCurrentMap As Boolean = False
    Private TempElralixVerStringLength As Byte
    Private bTempElralixVerStringLength As Boolean = False

    ''' <summary>
    ''' Becomes True only when UserPassword accepts a string in SetUserPinNumberText, and nothing in
    ''' this class sets it back to False.
    ''' </summary>
    Private bUserPinValid As Boolean = False
    Private bUserPinTried As Boolean = False
    Private UserPassword As PasswordConversion
    ''' <summary>
    ''' The central mode switch. While False, reads fill the first-read fields. Once CreateMemoryMap
    ''' succeeds it stays True, and version, firmware, serial and mafless bytes go to the Verify*
    ''' fields instead.
    ''' </summary>
    Private bMemoryMapInitialised As Boolean = False

    Private strDescription As String
    ''' <summary>
    ''' Starts as ECU_UNKNOWN and is set by FinishedSSMVersion, DeclareESLECU or
    ''' CreateMemoryMapFromFile. CreateMemoryMap picks the page layout from it.
    ''' </summary>
    Private strEcuType As EcuTypeDef = EcuTypeDef.ECU_UNKNOWN
    Private iParamDef As ParamDef
    ''' <summary>
    ''' Shared by SetOfflineElralixVersion and SetOfflineSsmVersion, so either setter switches both
    ''' version-string getters to their offline strings (subject to each getter's own checks).
    ''' </summary>
    Private bOfflineMode As Boolean = False
    Private ElralixVerString As String
    Private SsmVerString As String

    ''' <summary>
    ''' Progress of an ID-byte buffer: appends are accepted in VST_ReadyToRead and stop at
    ''' VST_Complete.
    ''' </summary>
    Private Enum VerStatusType
        VST_NotInitialised = 0
        VST_ReadyToRead = 1
        VST_Complete = 2
        VST_Error = 3
    End Enum


    ''' <summary>
    ''' Values 5 to 7 are the ELRALIX forms. DeclareESLECU promotes stock types into them, and
    ''' CreateMemoryMap gives them layouts with extra pages.
    ''' </summary>
    Public Enum EcuTypeDef
        ECU_UNKNOWN = 0
        ECU_VersionReadError = 1
        ECU_JECS_92_96_Impreza = 2
        ECU_JECS_96_98_Impreza = 3
        ECU_JECS_98_01_Impreza = 4
        ECU_JECS_92_96_ELRALIX = 5
        ECU_JECS_96_98_ELRALIX = 6
        ECU_JECS_98_01_ELRALIX = 7
        ECU_JECS_92_96_Legacy = 8
        ECU_JECS_96_98_Legacy = 9
        ECU_JECS_98_01_Legacy = 10


    End Enum
    ''' <summary>
    ''' Selects a parameter set. FinishedSSMVersion fills it from the ECU ID, and
    ''' CreateMemoryMapFromFile maps it back to an ECU type when no live read has happened.
    ''' </summary>
    Public Enum ParamDef
        Unknown = 0
        Subaru92_6 = 1
        Impreza97_8 = 2
        Legacy97_8 = 3
        Forrester97_8 = 4

    End Enum

    ''' <summary>
    ''' Negative codes passed as InputAddress to RegisterVerByte, each choosing which field a byte
    ''' lands in. SERNO_A00 to A11 run from -19 to -30 and map to serial indices 0 to 11.
    ''' </summary>
    Public Enum VerMsgType
        ECUVER_JECS_SSM_INC = -3
        ECUVER_ELRALIX_MAJOR = -4
        ECUVER_ELRALIX_MINOR = -5
        ECUVER_ELRALIX_FIRMWARE = -6
        ECUVER_JECS_FIVEBYTE0 = -7
        ECUVER_JECS_FIVEBYTE1 = -8
        ECUVER_JECS_FIVEBYTE2 = -9
        ECUVER_JECS_FIVEBYTE3 = -10
        ECUVER_JECS_FIVEBYTE4 = -11
        ECUVER_BOOSTSCALE = -12
        ECUVER_PINENABLE = -13
        ECUVER_CURRENTMAP = -14
        ECUVER_ELRALIX_UPGRADE_BYTE0 = -15
        ECUVER_ELRALIX_UPGRADE_BYTE1 = -16
        ECUVER_ELRALIX_UPGRADE_BYTE2 = -17
        ECUVER_ELRALIX_UPGRADE_BYTE3 = -18
        ECUVER_ELRALIX_SERNO_A00 = -19
        ECUVER_ELRALIX_SERNO_A01 = -20
        ECUVER_ELRALIX_SERNO_A02 = -21
        ECUVER_ELRALIX_SERNO_A03 = -22
        ECUVER_ELRALIX_SERNO_A04 = -23
        ECUVER_ELRALIX_SERNO_A05 = -24
        ECUVER_ELRALIX_SERNO_A06 = -25
        ECUVER_ELRALIX_SERNO_A07 = -26
        ECUVER_ELRALIX_SERNO_A08 = -27
        ECUVER_ELRALIX_SERNO_A09 = -28
        ECUVER_ELRALIX_SERNO_A10 = -29
        ECUVER_ELRALIX_SERNO_A11 = -30
        ECUVER_ELRALIX_SERNO_A12 = -31
        ECUVER_MAFLESSMODE = -32
        ECUVER_VERSTR_LENGTH = -200
        ECUVER_PIN_TEST_RESULT = -201

    End Enum

    ''' <summary>
    ''' Sizes every buffer. ReDim 48 gives 49 slots and ReDim 11 gives 12. The status starts as
    ''' ReadyToRead so the first read can begin without calling ResetSSMRead.
    ''' </summary>
    Public Sub New()
        ReDim SSMVersion(48)
        SSMVerPtr = 0
        SSMVerStatus = VerStatusType.VST_ReadyToRead
        ReDim ELRALIXSerialNoData(11)
        bELRALIXSerialNoData = {False, False, False, False, False, False, False, False, False, False, False, False}
        ReDim ELRALIXUpgradeBytes(3)
        bELRALIXUpgradeBytes = {False, False, False, False}
        ReDim JECSFiveByte(4)
        bJECSFiveByte = {False, False, False, False, False}
        UserPassword = New PasswordConversion
    End Sub

    ''' <summary>
    ''' Plain accessor. Setting it only matters before CreateMemoryMapFromFile, which reads it once.
    ''' </summary>
    Public Property ParamDefinition() As ParamDef
        Get
            Return iParamDef
        End Get
        Set(value As ParamDef)
            iParamDef = value
        End Set
    End Property

    ''' <summary>
    ''' Prepares for another read. Before a map exists it only rewinds the pointer, so old bytes
    ''' past the new pointer stay in the array but are ignored, because every reader stops at
    ''' SSMVerPtr. After the map exists it allocates fresh Verify buffers and clears the verify
    ''' version, firmware and serial flags, so VerifyMatchingECU sees only this read.
    ''' </summary>
    Public Sub ResetSSMRead()

        If bMemoryMapInitialised Then

            ReDim VerifySSMVersion(48)
            VerifySSMVerPtr = 0
            VerifySSMVerStatus = VerStatusType.VST_ReadyToRead
            ReDim VerifyELRALIXSerialNoData(11)
            bVerifyELRALIXSerialNoData = {False, False, False, False, False, False, False, False, False, False, False, False}
            bVerifyELRALIXMajorSet = False
            bVerifyELRALIXMinorSet = False
            bVerifyELRALIXFirmwareVersion = False

        Else
            SSMVerPtr = 0
            SSMVerStatus = VerStatusType.VST_ReadyToRead
        End If
    End Sub

    ''' <summary>
    ''' Routes one received byte by its VerMsgType code. Codes with no Case are ignored. Five-byte,
    ''' boost scale, current map and upgrade bytes are taken only before map initialisation. PIN
    ''' enable, version-string length and PIN test result are always stored. The remaining codes
    ''' switch between first-read and Verify fields.
    ''' </summary>
    Public Sub RegisterVerByte(ByVal InputData As Byte, ByVal InputAddress As Integer)
        Select Case InputAddress


            ' Appends to the current buffer while its status is ReadyToRead. Bytes beyond the
            ' array size are dropped without error. After FinishedSSMVersion marks the buffer
            ' complete, further bytes are dropped until ResetSSMRead.
            Case VerMsgType.ECUVER_JECS_SSM_INC
                If bMemoryMapInitialised Then
                    If VerifySSMVerStatus = VerStatusType.VST_ReadyToRead Then
                        If VerifySSMVersion.Count > VerifySSMVerPtr Then
                            VerifySSMVersion(VerifySSMVerPtr) = InputData
                            VerifySSMVerPtr += 1
                        End If
                    End If
                Else
                    If SSMVerStatus = VerStatusType.VST_ReadyToRead Then
                        If SSMVersion.Count > SSMVerPtr Then
                            SSMVersion(SSMVerPtr) = InputData
                            SSMVerPtr += 1
                        End If
                    End If
                End If
            Case VerMsgType.ECUVER_ELRALIX_MAJOR
                If bMemoryMapInitialised Then
                    VerifyELRALIXMajorVersion = InputData
                    bVerifyELRALIXMajorSet = True
                Else
                    ELRALIXMajorVersion = InputData
                    bELRALIXMajorSet = True

                End If

            Case VerMsgType.ECUVER_ELRALIX_MINOR
                If bMemoryMapInitialised Then
                    VerifyELRALIXMinorVersion = InputData
                    bVerifyELRALIXMinorSet = True
                Else
                    ELRALIXMinorVersion = InputData
                    bELRALIXMinorSet = True

                End If
            Case VerMsgType.ECUVER_ELRALIX_FIRMWARE
                If bMemoryMapInitialised Then
                    VerifyELRALIXFirmwareVersion = InputData
                    bVerifyELRALIXFirmwareVersion = True
                Else
                    ELRALIXFirmwareVersion = InputData
                    bELRALIXFirmwareVersion = True

                End If
            ' The ECU identity is fixed once the map exists, so a repeat read leaves these bytes
            ' untouched.
            Case VerMsgType.ECUVER_JECS_FIVEBYTE0
                If Not bMemoryMapInitialised Then
                    JECSFiveByte(0) = InputData
                    bJECSFiveByte(0) = True
                End If
            Case VerMsgType.ECUVER_JECS_FIVEBYTE1
                If Not bMemoryMapInitialised Then
                    JECSFiveByte(1) = InputData
                    bJECSFiveByte(1) = True
                End If
            Case VerMsgType.ECUVER_JECS_FIVEBYTE2
                If Not bMemoryMapInitialised Then
                    JECSFiveByte(2) = InputData
                    bJECSFiveByte(2) = True
                End If
            Case VerMsgType.ECUVER_JECS_FIVEBYTE3
                If Not bMemoryMapInitialised Then
                    JECSFiveByte(3) = InputData
                    bJECSFiveByte(3) = True
                End If
            Case VerMsgType.ECUVER_JECS_FIVEBYTE4
                If Not bMemoryMapInitialised Then
                    JECSFiveByte(4) = InputData
                    bJECSFiveByte(4) = True
                End If
            ' Writes straight into the shared ECUHardware object rather than a field of this
            ' class.
            Case VerMsgType.ECUVER_BOOSTSCALE
                If Not bMemoryMapInitialised Then
                    ECUHardware.BoostScale = InputData
                    bELRALIXBoostScaleRead = True
                End If
            ' Stored in every mode, so a PIN enable flag changed between reads is picked up.
            Case VerMsgType.ECUVER_PINENABLE
                ELRALIXPinEnabled = InputData
                bELRALIXPinEnabled = True
            Case VerMsgType.ECUVER_CURRENTMAP
                If Not bMemoryMapInitialised Then
                    ELRALIXCurrentMap = InputData
                    bELRALIXCurrentMap = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_UPGRADE_BYTE0
                If Not bMemoryMapInitialised Then
                    ELRALIXUpgradeBytes(0) = InputData
                    bELRALIXUpgradeBytes(0) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_UPGRADE_BYTE1
                If Not bMemoryMapInitialised Then
                    ELRALIXUpgradeBytes(1) = InputData
                    bELRALIXUpgradeBytes(1) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_UPGRADE_BYTE2
                If Not bMemoryMapInitialised Then
                    ELRALIXUpgradeBytes(2) = InputData
                    bELRALIXUpgradeBytes(2) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_UPGRADE_BYTE3
                If Not bMemoryMapInitialised Then
                    ELRALIXUpgradeBytes(3) = InputData
                    bELRALIXUpgradeBytes(3) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A00
                ' After initialisation this writes into VerifyELRALIXSerialNoData, which stays
                ' Nothing until ResetSSMRead has run, so ResetSSMRead must precede any re-read.
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(0) = InputData
                    bVerifyELRALIXSerialNoData(0) = True
                Else
                    ELRALIXSerialNoData(0) = InputData
                    bELRALIXSerialNoData(0) = True
                End If

            Case VerMsgType.ECUVER_ELRALIX_SERNO_A01
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(1) = InputData
                    bVerifyELRALIXSerialNoData(1) = True
                Else
                    ELRALIXSerialNoData(1) = InputData
                    bELRALIXSerialNoData(1) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A02
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(2) = InputData
                    bVerifyELRALIXSerialNoData(2) = True
                Else
                    ELRALIXSerialNoData(2) = InputData
                    bELRALIXSerialNoData(2) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A03
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(3) = InputData
                    bVerifyELRALIXSerialNoData(3) = True
                Else
                    ELRALIXSerialNoData(3) = InputData
                    bELRALIXSerialNoData(3) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A04
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(4) = InputData
                    bVerifyELRALIXSerialNoData(4) = True
                Else
                    ELRALIXSerialNoData(4) = InputData
                    bELRALIXSerialNoData(4) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A05
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(5) = InputData
                    bVerifyELRALIXSerialNoData(5) = True
                Else
                    ELRALIXSerialNoData(5) = InputData
                    bELRALIXSerialNoData(5) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A06
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(6) = InputData
                    bVerifyELRALIXSerialNoData(6) = True
                Else
                    ELRALIXSerialNoData(6) = InputData
                    bELRALIXSerialNoData(6) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A07
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(7) = InputData
                    bVerifyELRALIXSerialNoData(7) = True
                Else
                    ELRALIXSerialNoData(7) = InputData
                    bELRALIXSerialNoData(7) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A08
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(8) = InputData
                    bVerifyELRALIXSerialNoData(8) = True
                Else
                    ELRALIXSerialNoData(8) = InputData
                    bELRALIXSerialNoData(8) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A09
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(9) = InputData
                    bVerifyELRALIXSerialNoData(9) = True
                Else
                    ELRALIXSerialNoData(9) = InputData
                    bELRALIXSerialNoData(9) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A10
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(10) = InputData
                    bVerifyELRALIXSerialNoData(10) = True
                Else
                    ELRALIXSerialNoData(10) = InputData
                    bELRALIXSerialNoData(10) = True
                End If
            Case VerMsgType.ECUVER_ELRALIX_SERNO_A11
                If bMemoryMapInitialised Then
                    VerifyELRALIXSerialNoData(11) = InputData
                    bVerifyELRALIXSerialNoData(11) = True
                Else
                    ELRALIXSerialNoData(11) = InputData
                    bELRALIXSerialNoData(11) = True
                End If
            Case VerMsgType.ECUVER_MAFLESSMODE
                If bMemoryMapInitialised Then
                    VerifyELRALIXMaflessMode = InputData
                    bVerifyELRALIXMaflessMode = True
                Else
                    ELRALIXMaflessMode = InputData
                    bELRALIXMaflessMode = True
                End If
            ' Stored in every mode and only buffered here.
            Case VerMsgType.ECUVER_VERSTR_LENGTH
                TempElralixVerStringLength = InputData
                bTempElralixVerStringLength = True
            ' Result of a PIN test, stored in every mode with a flag so callers can tell "not yet
            ' received" from a zero result.
            Case VerMsgType.ECUVER_PIN_TEST_RESULT
                PinResult = InputData
                bPinResult = True
        End Select


    End Sub

    ''' <summary>
    ''' Returns ECU_UNKNOWN until FinishedSSMVersion, DeclareESLECU or CreateMemoryMapFromFile
    ''' assigns a type.
    ''' </summary>
    Public Function GetECUType() As EcuTypeDef
        Return strEcuType
    End Function
    Public Function GetECUDescription() As String
        Return strDescription
    End Function

    ''' <summary>
    ''' Always reflects the first read, even after map initialisation.
    ''' IsCurrentCommsELRALIXVersionValid is the variant that follows the latest read.
    ''' </summary>
    Public Function IsELRALIXVersionValid() As Boolean
        Return (bELRALIXMajorSet And bELRALIXMinorSet)
    End Function
    Public Function GetELRALIXMajorVersion() As Integer
        Return ELRALIXMajorVersion
    End Function
    Public Function GetELRALIXMinorVersion() As Integer
        Return ELRALIXMinorVersion
    End Function

    ''' <summary>
    ''' Only the lowest bit of the enable byte counts. For example, 3 gives True and 2 gives False,
    ''' and a byte that never arrived gives False.
    ''' </summary>
    Public Function IsPINRequired() As Boolean
        ' Returns true if a pin has been enabled on the current useage block
        Dim Result As Boolean = False
        If bELRALIXPinEnabled Then
            If ((ELRALIXPinEnabled Mod 2) = 1) Then
                Result = True
            End If
        End If
        Return Result
    End Function

    Public Function IsPINResultValid() As Boolean
        Return bPinResult
    End Function
    Public Function GetPINResult() As Byte
        Return PinResult
    End Function
    ''' <summary>
    ''' Picks the Verify flags once the map exists, so the answer describes the read in progress
    ''' rather than the first one.
    ''' </summary>
    Public Function IsCurrentCommsELRALIXVersionValid() As Boolean
        If bMemoryMapInitialised Then
            Return (bVerifyELRALIXMajorSet And bVerifyELRALIXMinorSet)
        Else
            Return (bELRALIXMajorSet And bELRALIXMinorSet)
        End If
    End Function
    Public Function GetCurrentCommsELRALIXMajorVersion() As Integer
        If bMemoryMapInitialised Then
            Return VerifyELRALIXMajorVersion
        Else

            Return ELRALIXMajorVersion
        End If
    End Function
    Public Function GetCurrentCommsELRALIXMinorVersion() As Integer
        If bMemoryMapInitialised Then
            Return VerifyELRALIXMinorVersion
        Else
            Return ELRALIXMinorVersion
        End If
    End Function

    ''' <summary>
    ''' When offline mode is on, it returns ElralixVerString even if a live version was read, and
    ''' SetOfflineSsmVersion can also turn offline mode on. Otherwise major and minor are joined
    ''' without padding, so 2 and 5 give "2.5" and 2 and 15 give "2.15".
    ''' </summary>
    Public Function GetELRALIXVersionString() As String
        If bOfflineMode Then
            Return ElralixVerString
        Else
            If bELRALIXMajorSet And bELRALIXMinorSet Then
                Return ELRALIXMajorVersion.ToString + "." + ELRALIXMinorVersion.ToString
            Else
                Return "Unknown"
            End If
        End If
    End Function

    ''' <summary>
    ''' Any nonzero mode byte means mafless. A byte that never arrived counts as not mafless. This
    ''' reads the first-read value only.
    ''' </summary>
    Public Function IsMaflessMode() As Boolean
        Dim Result As Boolean = False
        If bELRALIXMaflessMode Then
            If ELRALIXMaflessMode <> 0 Then Result = True
        End If
        Return Result
    End Function


    ''' <summary>
    ''' Closes the current read. On a repeat read it returns whether the ID bytes match the first
    ''' read. On a first read it always returns True and reports the outcome through strEcuType
    ''' instead.
    ''' </summary>
    Public Function FinishedSSMVersion() As Boolean
        Dim bSuccess As Boolean = True
        Dim i As Integer
        Dim iSsmVersion As Integer

        If bMemoryMapInitialised Then
            VerifySSMVerStatus = VerStatusType.VST_Complete
            ' Lengths must match before bytes are compared. For example, 3 stored bytes against 3
            ' verify bytes compares indices 0 to 2, while 3 against 2 fails at once.
            If VerifySSMVerPtr = SSMVerPtr Then
                For i = 0 To SSMVerPtr - 1
                    If SSMVersion(i) <> VerifySSMVersion(i) Then bSuccess = False
                Next
            Else
                bSuccess = False
            End If
        Else
            SSMVerStatus = VerStatusType.VST_Complete

            ' First check to see if we know what type of ECU we've read from
            ' Only certain values are valid
            ' Bytes are packed big-endian into one value; with only two bytes the low byte is 0.
            ' Example: &H12, &H34 gives 1179648 + 13312 = 1192960 (&H123400); adding a third byte
            ' &H05 gives 1192965. A short read leaves it 0, whatever an earlier read left behind.
            If (SSMVerPtr = 0) Or (SSMVerPtr = 1) Then
                strEcuType = EcuTypeDef.ECU_VersionReadError
            ElseIf SSMVerPtr = 2 Then
                iSsmVersion = (65536 * SSMVersion(0)) + (256 * SSMVersion(1))
            Else
                iSsmVersion = (65536 * SSMVersion(0)) + (256 * SSMVersion(1)) + SSMVersion(2)
            End If
            ' Only exact ID matches are recognised. An unmatched ID, including the 0 left by a
            ' short read, sets ECU_VersionReadError but keeps any earlier strDescription and
            ' iParamDef. The MY99/MY00 case sets type and description but leaves iParamDef as it
            ' was.
            Select Case iSsmVersion
                Case 7484578
                    strDescription = "ECU G7 - BC/BF Legacy"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Legacy
                    iParamDef = ParamDef.Subaru92_6
                Case 7553045
                    strDescription = "ECU U8 - GC8A WRX"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7553046
                    strDescription = "ECU W6 - GC8A WRX"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7618577
                    strDescription = "ECU W9 - GC8B WRX"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7618578
                    strDescription = "ECU 2C - GC8B WRX"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7618580
                    strDescription = "ECU Z4 - GC8C WRX"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7618583
                    strDescription = "ECU 6K - GC8C STi, UK PPP"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7618590
                    strDescription = "ECU 7K - GC8C STI"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7618599
                    strDescription = "ECU B4 - GF8? WRX Auto"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7618626
                    strDescription = "ECU V7 - GC8B,GF8B Turbo 2000"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 7618629
                    strDescription = "ECU 7D - GC8C,GF8C Turbo 2000"
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_Impreza
                    iParamDef = ParamDef.Subaru92_6
                Case 10682643
                    strDescription = "ECU MY97/MY98 Impreza"
                    strEcuType = EcuTypeDef.ECU_JECS_96_98_Impreza
                    iParamDef = ParamDef.Impreza97_8
                Case 10617107
                    strDescription = "ECU MY97/MY98 Legacy"
                    strEcuType = EcuTypeDef.ECU_JECS_96_98_Legacy
                    iParamDef = ParamDef.Legacy97_8
                Case 10555405
                    strDescription = "ECU MY99/MY00"
                    strEcuType = EcuTypeDef.ECU_JECS_98_01_Impreza
                Case Else
                    strEcuType = EcuTypeDef.ECU_VersionReadError
            End Select
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' Formats the packed ID as six hex digits. For example, bytes &amp;HA1, &amp;H02 give
    ''' 10551808, shown as "A10200". Bytes after the third are never included.
    ''' </summary>
    Public Function GetSSMVersionString() As String
        Dim version As Integer
        ' bOfflineMode is shared by both offline setters; a completed SSM read still wins, as in
        ' SetOfflineSsmVersion.
        If bOfflineMode And SSMVerStatus <> VerStatusType.VST_Complete Then
            Return SsmVerString
        Else
            If SSMVerStatus <> VerStatusType.VST_Complete Then
                Return "Unknown"
            Else
                ' Fewer than two ID bytes cannot form an ID, so this returns "Unknown" even when
                ' the read completed.
                If (SSMVerPtr = 0) Or (SSMVerPtr = 1) Then
                    Return "Unknown"
                End If
                If SSMVerPtr = 2 Then
                    version = (65536 * SSMVersion(0)) + (256 * SSMVersion(1))
                Else
                    version = (65536 * SSMVersion(0)) + (256 * SSMVersion(1)) + SSMVersion(2)

                End If
                Return version.ToString("X6")
            End If
        End If
    End Function

    ''' <summary>
    ''' Ignored once a live major version byte has arrived, so real data is not replaced by a stored
    ''' string.
    ''' </summary>
    Public Sub SetOfflineElralixVersion(ByVal InputString As String)
        If Not bELRALIXMajorSet Then
            bOfflineMode = True
            ElralixVerString = InputString
        End If
    End Sub

    ''' <summary>
    ''' Ignored after a completed SSM read. Before that it sets the shared offline flag and stores
    ''' the string GetSSMVersionString will return.
    ''' </summary>
    Public Sub SetOfflineSsmVersion(ByVal InputString As String)
        If SSMVerStatus <> VerStatusType.VST_Complete Then
            bOfflineMode = True
            SsmVerString = InputString
        End If
    End Sub

    ''' <summary>
    ''' Used when the ECU type comes from ParamDefinition rather than a live ID read. Impreza97_8
    ''' and Forrester97_8 map to the 96/98 ELRALIX type, Legacy97_8 maps to the 96/98 Legacy type,
    ''' and Subaru92_6 maps to the 92/96 ELRALIX type. Unknown leaves strEcuType untouched, so
    ''' CreateMemoryMap acts on whatever type was already set.
    ''' </summary>
    Public Sub CreateMemoryMapFromFile()
        If Not bMemoryMapInitialised Then
            Select Case ParamDefinition
                Case ParamDef.Impreza97_8
                    strEcuType = EcuTypeDef.ECU_JECS_96_98_ELRALIX

                Case ParamDef.Legacy97_8
                    strEcuType = EcuTypeDef.ECU_JECS_96_98_Legacy

                Case ParamDef.Subaru92_6
                    strEcuType = EcuTypeDef.ECU_JECS_92_96_ELRALIX

                Case ParamDef.Forrester97_8
                    strEcuType = EcuTypeDef.ECU_JECS_96_98_ELRALIX

            End Select

            CreateMemoryMap()
        End If
    End Sub

    ''' <summary>
    ''' Runs at most once with effect. Types without a Case here (unknown, read error, stock 92/96
    ''' Legacy and the 98/01 types) add no pages and leave the flag False, so later reads keep
    ''' filling the first-read fields.
    ''' </summary>
    Public Sub CreateMemoryMap()

        If Not bMemoryMapInitialised Then
            Select Case strEcuType
                Case EcuTypeDef.ECU_JECS_92_96_Impreza
                    Create9296MemoryMap()
                    bMemoryMapInitialised = True
                Case EcuTypeDef.ECU_JECS_96_98_Impreza
                    Create9698MemoryMap()
                    bMemoryMapInitialised = True
                Case EcuTypeDef.ECU_JECS_92_96_ELRALIX
                    CreateELRALIX9296MemoryMap()
                    bMemoryMapInitialised = True
                Case EcuTypeDef.ECU_JECS_96_98_ELRALIX
                    CreateELRALIX9698MemoryMap()
                    bMemoryMapInitialised = True
                Case EcuTypeDef.ECU_JECS_96_98_Legacy
                    CreateELRALIX9698MemoryMap()
                    bMemoryMapInitialised = True
            End Select
            If bMemoryMapInitialised Then
                ' Every layout also gets this one-byte page at -1000, added only after a layout
                ' case has succeeded.
                ECUHardware.Memory.AddMemoryPage(-1000, 1, True, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' &amp;H1000 plus &amp;HF000 ends at &amp;H10000, so the two pages cover &amp;H0 to &amp;HFFFF
    ''' with no gap.
    ''' </summary>
    Private Sub Create9698MemoryMap()
        ECUHardware.Memory.AddMemoryPage(&H0, &H1000, True, True)
        ECUHardware.Memory.AddMemoryPage(&H1000, &HF000, False, False)

    End Sub
    ''' <summary>
    ''' Same span as the stock 96/98 layout. The only differences are the last flag on the second
    ''' page and an added &amp;H1000-byte page from &amp;H10000 to &amp;H10FFF.
    ''' </summary>
    Private Sub CreateELRALIX9698MemoryMap()
        ECUHardware.Memory.AddMemoryPage(&H0, &H1000, True, True)
        ECUHardware.Memory.AddMemoryPage(&H1000, &HF000, False, True)
        ECUHardware.Memory.AddMemoryPage(&H10000, &H1000, False, True)

    End Sub
    ''' <summary>
    ''' Covers &amp;H0 to &amp;H14FF and &amp;H8000 to &amp;HFFFF, leaving &amp;H1500 to &amp;H7FFF
    ''' without a page.
    ''' </summary>
    Private Sub Create9296MemoryMap()
        ECUHardware.Memory.AddMemoryPage(&H0, &H1500, True, True)
        ECUHardware.Memory.AddMemoryPage(&H8000, &H8000, False, False)

    End Sub
    ''' <summary>
    ''' Adds &amp;H2000 to &amp;H7FFF and &amp;H10000 to &amp;H11FFF on top of the stock 92/96
    ''' pages. &amp;H1500 to &amp;H1FFF stays without a page.
    ''' </summary>
    Private Sub CreateELRALIX9296MemoryMap()
        ECUHardware.Memory.AddMemoryPage(&H0, &H1500, True, True)
        ECUHardware.Memory.AddMemoryPage(&H2000, &H6000, False, True)
        ECUHardware.Memory.AddMemoryPage(&H8000, &H8000, False, True)
        ECUHardware.Memory.AddMemoryPage(&H10000, &H2000, False, True)

    End Sub
    Public Function IsMemoryMapInitialised() As Boolean
        Return bMemoryMapInitialised
    End Function

    ''' <summary>
    ''' Converts the zero-based index to a one-based number, so 0 gives 1 and 2 gives 3. With no map
    ''' byte received, it returns 1.
    ''' </summary>
    Public Function GetMapNumber() As Integer
        If bELRALIXCurrentMap Then
            Return (ELRALIXCurrentMap + 1)
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Empty Case branches do not fall through in VB, so the three stock Impreza types return
    ''' False; the stock 92/96 Legacy returns True without any check. Types not listed, including
    ''' 98/01 ELRALIX, also return False.
    ''' </summary>
    Public Function IsELRALIXSerialNumberValid() As Boolean
        Dim bSuccess As Boolean = False
        Select Case strEcuType
            Case EcuTypeDef.ECU_JECS_92_96_Impreza

            Case EcuTypeDef.ECU_JECS_96_98_Impreza

            Case EcuTypeDef.ECU_JECS_98_01_Impreza


            Case EcuTypeDef.ECU_JECS_92_96_Legacy
                bSuccess = True
            Case EcuTypeDef.ECU_JECS_92_96_ELRALIX
                ' First task is to do simple checksum check on the array of data
                ' Check that we have all the data in order to process checks

                bSuccess = True

                ' All twelve serial bytes must have arrived. A single missing one gives False
                ' without decrypting anything.
                For index As Integer = 0 To 11
                    If bELRALIXSerialNoData(index) = False Then
                        bSuccess = False
                    End If
                Next

                If bSuccess Then
                    Dim bCheckSumOk As Boolean
                    Dim cryptoHelper As New Crypto

                    ' Create a encrypt/decrypt helper class
                    Dim psppTestBytes As Byte() = CType(cryptoHelper.Decrypt(ELRALIXSerialNoData, 12), Byte())

                    ' First checking that the checksum over the 12 bytes is OK
                    Dim bXorCheckSumOK As Boolean = False
                    Dim bTotalCheckSumOk As Boolean = False

                    ' Both checks run on the decrypted bytes, with a length two less than the
                    ' decrypted array. CBool turns the XOR check's result into a pass flag.
                    bXorCheckSumOK = CBool(cryptoHelper.XorCheckSum(psppTestBytes, psppTestBytes.Count - 2))

                    ' The additive checksum must equal the byte at index 11, so the decrypted
                    ' array needs at least twelve bytes. Both checks must pass for the serial to
                    ' be valid.
                    bCheckSumOk = If(cryptoHelper.CheckSum(psppTestBytes, psppTestBytes.Count - 2) = psppTestBytes(11), True, False)

                    bTotalCheckSumOk = (bCheckSumOk And bXorCheckSumOK)

                    bSuccess = bTotalCheckSumOk
                End If

            ' The 96/98 Legacy type is validated like the ELRALIX types because it uses the same
            ' memory layout.
            Case EcuTypeDef.ECU_JECS_96_98_ELRALIX, EcuTypeDef.ECU_JECS_96_98_Legacy

                ' First task is to do simple checksum check on the array of data
                ' Check that we have all the data in order to process checks

                bSuccess = True

                ' Same completeness test as the 92/96 branch: any missing serial byte fails before
                ' decryption.
                For index As Integer = 0 To 11
                    If bELRALIXSerialNoData(index) = False Then
                        bSuccess = False
                    End If
                Next

                If bSuccess Then
                    Dim bCheckSumOk As Boolean
                    Dim cryptoHelper As New Crypto

                    ' Create a encrypt/decrypt helper class
                    Dim psppTestBytes As Byte() = CType(cryptoHelper.Decrypt(ELRALIXSerialNoData, 12), Byte())

                    ' First checking that the checksum over the 12 bytes is OK
                    Dim bXorCheckSumOK As Boolean = False
                    Dim bTotalCheckSumOk As Boolean = False

                    ' Identical checks to the 92/96 branch: XOR check plus an additive checksum
                    ' compared with byte 11.
                    bXorCheckSumOK = CBool(cryptoHelper.XorCheckSum(psppTestBytes, psppTestBytes.Count - 2))

                    bCheckSumOk = If(cryptoHelper.CheckSum(psppTestBytes, psppTestBytes.Count - 2) = psppTestBytes(11), True, False)

                    bTotalCheckSumOk = (bCheckSumOk And bXorCheckSumOK)

                    bSuccess = bTotalCheckSumOk

                End If
        End Select
        Return bSuccess
    End Function

    ''' <summary>
    ''' Before the map exists it returns True without comparing anything. Afterwards it needs the
    ''' same ID bytes, the same presence of major and minor in both reads, and equal values where
    ''' present. The mafless byte is compared only if the first read had one. The firmware version
    ''' is not compared.
    ''' </summary>
    Public Function VerifyMatchingECU() As Boolean
        Dim bSuccess = True
        Dim i As Integer

        If bMemoryMapInitialised Then

            If VerifySSMVerPtr = SSMVerPtr Then
                For i = 0 To SSMVerPtr - 1
                    If SSMVersion(i) <> VerifySSMVersion(i) Then bSuccess = False
                Next
            Else
                bSuccess = False
            End If
            ' A version present in one read but not the other fails outright. For example, major 2
            ' on the first read and no major byte on the repeat gives False.
            If (bELRALIXMajorSet = bVerifyELRALIXMajorSet) And (bELRALIXMinorSet = bVerifyELRALIXMinorSet) Then

                If bELRALIXMajorSet Then
                    If ELRALIXMajorVersion <> VerifyELRALIXMajorVersion Then bSuccess = False
                End If

                If bELRALIXMinorSet Then
                    If ELRALIXMinorVersion <> VerifyELRALIXMinorVersion Then bSuccess = False
                End If

                If bELRALIXMaflessMode Then
                    If ELRALIXMaflessMode <> VerifyELRALIXMaflessMode Then bSuccess = False
                End If

                ' Each serial index must be either present in both reads with equal values, or
                ' absent from both.
                For i = 0 To 11
                    If bELRALIXSerialNoData(i) Then
                        If bVerifyELRALIXSerialNoData(i) Then
                            If VerifyELRALIXSerialNoData(i) <> ELRALIXSerialNoData(i) Then bSuccess = False
                        Else
                            bSuccess = False
                        End If
                    Else
                        If bVerifyELRALIXSerialNoData(i) Then bSuccess = False
                    End If
                Next
            Else
                bSuccess = False
            End If
        End If
        Return bSuccess
    End Function

    Public Function IsUserPinSet() As Boolean
        Return bUserPinValid
    End Function

    ''' <summary>
    ''' Only an accepted string changes state. A rejected one leaves any earlier valid PIN in place.
    ''' </summary>
    Public Sub SetUserPinNumberText(ByRef InputString As String)
        If UserPassword.SetUserPassword(InputString) Then
            bUserPinValid = True
        End If
    End Sub

    ''' <summary>
    ''' Delegates the byte conversion and its success result to UserPassword. The PIN is only
    ''' meaningful after IsUserPinSet returns True.
    ''' </summary>
    Public Function GetUserPinNumber(ByVal ByteLength As Integer, ByRef OutputPinNumber() As Byte) As Boolean
        Return UserPassword.GetPasswordBytes(ByteLength, OutputPinNumber)
    End Function

    ''' <summary>
    ''' Checks a candidate string without storing it or changing bUserPinValid.
    ''' </summary>
    Public Function IsThisPinValid(ByRef InputString As String) As Boolean
        Return UserPassword.CheckPasswordValid(InputString)
    End Function

    ''' <summary>
    ''' Promotes a stock type to its ELRALIX type when the add-on version bytes were read. It must
    ''' run before CreateMemoryMap, because the layout is chosen from strEcuType and nothing here
    ''' changes once the map exists.
    ''' </summary>
    Public Sub DeclareESLECU()
        If Not bMemoryMapInitialised Then
            ' Before map initialisation this tests the first-read flags, so both the major and the
            ' minor byte must have arrived for any promotion.
            If IsCurrentCommsELRALIXVersionValid() Then
                Select Case strEcuType
                    Case EcuTypeDef.ECU_JECS_92_96_Impreza
                        strEcuType = EcuTypeDef.ECU_JECS_92_96_ELRALIX
                        strDescription = "ELRALIX ECU MY92/MY96 Impreza"

                    Case EcuTypeDef.ECU_JECS_96_98_Impreza
                        strEcuType = EcuTypeDef.ECU_JECS_96_98_ELRALIX
                        strDescription = "ELRALIX ECU MY97/MY98 Impreza"
                    ' The 92/96 Legacy is promoted to the 92/96 ELRALIX type and shares its
                    ' description; 96/98 Legacy is left as is since it already gets the ELRALIX
                    ' layout.
                    Case EcuTypeDef.ECU_JECS_92_96_Legacy
                        strEcuType = EcuTypeDef.ECU_JECS_92_96_ELRALIX
                        strDescription = "ELRALIX ECU MY92/MY96 Impreza"
                End Select
            End If
        End If
    End Sub
End Class
