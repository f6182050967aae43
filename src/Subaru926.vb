Imports System.Math

''' <summary>
''' Holds no fields, only the one builder function, so every Parameter, group and tree heading
''' exists only as a local of that call. Separate calls therefore share no objects.
''' </summary>
Public Class Subaru926
    ''' <summary>
    ''' Builds every calibration table, its editor grouping and the live logger channels for this
    ''' ECU family. Returns them as a Collection of tree groups in display order. The firmware
    ''' version is read once per call, and each call creates fresh objects.
    ''' </summary>
    Function Create_Subaru926_Definition()

        ' These nine addresses are declared without values. The Map Version block gives each a
        ' default, and the firmware check may overwrite it. Every Parameter that reads one (the
        ' two IAT tables, the five RPM parameters, LoadLimitParam and IgnitionAdvance) is
        ' constructed after that check. Moving any of those constructors above it would pass a
        ' Nothing address.
        Dim IgnitionAdvanceAddress As String
        Dim RpmLimit1Address As String
        Dim RpmLimit2Address As String
        Dim RpmLimit3Address As String
        Dim RpmLimit4Address As String
        Dim RpmRestartAddress As String
        Dim IATIgnRetardAddress As String
        Dim IATFuelEnrichAddress As String
        Dim LoadLimitAddress As String
        ' This flag starts True and only the firmware check clears it. It is read once, while the
        ' Limits heading is filled.
        Dim speedLimit As Boolean

        ' In each Single() array the first entry multiplies the raw count and the second is added,
        ' as the worked readings in this file bear out. A table that follows a live channel gets
        ' that channel as its last constructor argument. Several of these objects are added to
        ' more than one group, so each group holds a reference to the same instance.
        Dim InjOpenTime As Parameter
        Dim InjOpenLag As Parameter
        Dim EngineLoad As Parameter
        Dim Inj1OpenTime As Parameter
        Dim MAFSig As Parameter
        Dim MAFAirflow As Parameter
        Dim TPSR As Parameter
        Dim RequestedAFR As Parameter
        Dim CoolantAFREnrichment As Parameter
        Dim WideLambda As Parameter
        Dim FuellingTrimAverage As Parameter
        Dim FineFuelTrim As Parameter
        Dim WastegateDuty As Parameter
        Dim IgnitionAdvanceLog As Parameter
        Dim IgnitionTimingParam As Parameter
        Dim FineIgnTrim As Parameter
        Dim TPS As Parameter
        Dim BatteryVoltage As Parameter
        Dim IATCorr As Parameter
        Dim IAT As Parameter
        Dim VehicleSpeed As Parameter
        Dim CoolantTemp As Parameter
        Dim CoolantTempForTables As Parameter
        Dim EngSpeed As Parameter
        Dim EngSpeed50 As Parameter
        Dim MaxLambda As Parameter
        Dim MinLambda As Parameter
        Dim CoarseFuelTrim As Parameter
        Dim BaroPress As Parameter
        Dim BaroPressForTables As Parameter
        Dim ManifoldPress As Parameter
        Dim IAMSearchStep As Parameter
        Dim LoggedIgnAdvMultiplier As Parameter
        Dim IAMAfterReset As Parameter
        Dim IAMIgnAdvThresh As Parameter
        Dim KnockEventCount As Parameter
        Dim CurrentMapParam As Parameter
        Dim ResetOnMapSwitchParam As Parameter
        Dim MapSwitchEnableParam As Parameter
        Dim IgnOnTP1 As Parameter
        Dim IgnOnTP2 As Parameter
        Dim IgnOffTP As Parameter
        Dim CELFlashLengthParam As Parameter
        Dim injectorScaling As Parameter
        Dim MAFScale As Parameter
        Dim MinSolenoidDutyParam As Parameter
        Dim EditableIgnAdvMultiplier As Parameter
        Dim BoostCeilingParam As Parameter
        Dim PerMapFuelScaleParam As Parameter
        Dim MaflessSelect As ByteSelectParameter
        Dim IATGradient As Parameter
        Dim IATOffset As Parameter
        Dim IATIgnRetard As Parameter
        Dim IATFuelEnrich As Parameter
        Dim RpmLimit1 As Parameter
        Dim RpmLimit2 As Parameter
        Dim RpmLimit3 As Parameter
        Dim RpmLimit4 As Parameter
        Dim RpmRestart As Parameter
        Dim Speedlimita As Parameter
        Dim SpeedLimitb As Parameter
        Dim SpeedLimitc As Parameter
        Dim BoostErrorThresh1 As Parameter
        Dim BoostErrorThresh2 As Parameter
        Dim BoostErrorThresh3 As Parameter
        Dim BoostErrorThresh4 As Parameter
        Dim MAPSensorBoostGradient As Parameter
        Dim MAPSensorBoostGradientOffset As Parameter
        Dim MAPSensorBaroGradient As Parameter
        Dim MAPSensorBaroGradientOffset As Parameter
        Dim MAPSensorBaroSSMGradient As Parameter
        Dim MAPSensorBaroSSMGradientOffset As Parameter
        Dim ContinuousUnderBoostGainsParam As Parameter
        Dim BurstUnderBoostGainsParam As Parameter
        Dim ContinuousOverBoostGainsParam As Parameter
        Dim BurstOverBoostGainsParam As Parameter
        Dim MAFCurve As Parameter
        Dim IdleSpeedTarget As Parameter
        Dim ReInjectionParam As Parameter
        Dim LoadLimitParam As Parameter
        Dim BoostLimitParam As Parameter
        Dim Fuelling As Parameter
        Dim FuelEngSpeedAxis As Parameter
        Dim FuelLoadAxis As Parameter
        Dim fuellingTrim As Parameter
        Dim TrimEngSpeedAxis As Parameter
        Dim TrimLoadAxis As Parameter
        Dim BaseIgnition As Parameter
        Dim IgnEngSpeedAxis As Parameter
        Dim IgnLoadAxis As Parameter
        Dim IgnitionAdvance As Parameter
        Dim TotalIgnition As Parameter
        Dim BoostTargetParam As Parameter
        Dim BoostEngSpeedAxis As Parameter
        Dim BoostThrottleAxis As Parameter
        Dim BoostDuty As Parameter
        Dim DutyEngSpeedAxis As Parameter
        Dim DutyThrottleAxis As Parameter
        Dim KnockRetard As Parameter
        Dim KnockEngSpeedAxis As Parameter
        Dim KnockLoadAxis As Parameter
        Dim SSMLogTable As Parameter

        ' Each group is given a label, a layout type and a Boolean, and then one or more
        ' Parameters through Add. The layout types used are OneDValue, OneDCollection, TwoDArray,
        ' ThreeDMap, ByteSelList and LogParam.
        Dim BoostThresh As UserObject
        Dim ContinuousUnderBoostGains As UserObject
        Dim BurstUnderBoostGains As UserObject
        Dim ContinuousOverBoostGains As UserObject
        Dim BurstOverBoostGains As UserObject
        Dim CurrentMap As UserObject
        Dim ResetOnMapSwitch As UserObject
        Dim MapSwitchEnable As UserObject
        Dim MapSwitchTPThresholds As UserObject
        Dim CELFlashLength As UserObject
        Dim IATSensorParams As UserObject
        Dim PerMapFuelScale As UserObject
        Dim MAFlessEnable As UserObject
        Dim IgnitionRetard As UserObject
        Dim FuelEnrich As UserObject
        Dim BoostCeiling As UserObject
        Dim MAF_Cal As UserObject
        Dim InjectorScaleUO As UserObject
        Dim IAMValue As UserObject
        Dim MinSolenoidDuty As UserObject
        Dim SpeedLimiting As UserObject
        Dim RPMLimiting As UserObject
        Dim IdleUO As UserObject
        Dim ReInjectionUO As UserObject
        Dim LoadLimit As UserObject
        Dim BoostLimit As UserObject
        Dim MAPSensor As UserObject
        Dim IAMControl As UserObject
        Dim MAFSensorParameters As UserObject
        Dim FuelMap As UserObject
        Dim FuelTrimUO As UserObject
        Dim IgnitionBaseMap As UserObject
        Dim IgnitionAdvanceMap As UserObject
        Dim IgnitionTotalMap As UserObject
        Dim BoostTarget As UserObject
        Dim BoostDutyMap As UserObject
        Dim KnockControlMap As UserObject
        Dim InjectorOpeningTimes As UserObject
        Dim InjectorOpeningLag As UserObject
        Dim LoadVal As UserObject
        Dim Injector1OpeningTime As UserObject
        Dim IgnitionTiming As UserObject
        Dim MAFSignal As UserObject
        Dim MAFMeasure As UserObject
        Dim ThrottleRate As UserObject
        Dim CurrentAFR As UserObject
        Dim TempCorrection As UserObject
        Dim LambdaSignal As UserObject
        Dim AvgCLFuelCorrection As UserObject
        Dim FineFuelCorrection As UserObject
        Dim WastegateDutyLog As UserObject
        Dim FineIgnCorrection As UserObject
        Dim PercentThrottlePosition As UserObject
        Dim IntakeAirTemp As UserObject
        Dim IATIgnRetardLog As UserObject
        Dim VehicleSpeedLog As UserObject
        Dim ECT As UserObject
        Dim CoolantLUT As UserObject
        Dim EngSpeedLog As UserObject
        Dim EngSpeed50Log As UserObject
        Dim MaxLambdaLog As UserObject
        Dim MinLambdaLog As UserObject
        Dim CoarseFuel As UserObject
        Dim BaroPressure As UserObject
        Dim BaroPressLUT As UserObject
        Dim ManifoldPressure As UserObject
        Dim IAMSearchStepLog As UserObject
        Dim IAM As UserObject
        Dim BatteryVoltageLog As UserObject
        Dim KnockCount As UserObject

        ' Twelve editor headings are declared here. They and the Data Logger heading, which is
        ' declared further down, make up the thirteen entries returned.
        Dim Fuel As TreeObject
        Dim Ignition As TreeObject
        Dim Boost As TreeObject
        Dim TDynamics As TreeObject
        Dim MaflessOnly As TreeObject
        Dim IdleMaps As TreeObject
        Dim Knock As TreeObject
        Dim Sensors As TreeObject
        Dim Limits As TreeObject
        Dim Actuators As TreeObject
        Dim CEL As TreeObject
        Dim MapSwitching As TreeObject
        ' This instance is created near the end of the function and used for one method call. Its
        ' result becomes the second group under CEL.
        Dim New4GCommon As CreateSSMUserObject9296

        ' This is a 1-based VB Collection. It stays empty until every heading, the Data Logger
        ' included, has been filled.
        Dim Colls As New Collection
        Dim BoostPressureConversion As BoostConversion
        Dim BoostErrorConversion As BoostConversion
        ' Each of these is one instance shared by several parameters. BoostPressureConversion
        ' scales the manifold pressure channel, the boost limit table and the boost target map.
        ' BoostErrorConversion scales all four boost error thresholds. Changing either one changes
        ' every parameter that holds it.
        BoostPressureConversion = New BoostConversion(-1)
        ' It is built with a different argument from the pressure conversion, so the threshold
        ' bytes do not share a scale object with the boost pressure tables.
        BoostErrorConversion = New BoostConversion(0)

        '--------Logger Values--------------------------------------------------------------------

        InjOpenTime = New Parameter("1302", "Inj Open Time (ms)", Parameter.ECUDataType.ECUSingle, New Single() {2.56, 0, 0}, 1, 1, "F0")
        ' This channel is ten times finer than InjOpenTime. At 0.256 per count, raw 100 reads
        ' 25.6, while InjOpenTime at 2.56 per count shows the same raw 100 as 256.
        InjOpenLag = New Parameter("1303", "Inj Opening Lag (ms)", Parameter.ECUDataType.ECUSingle, New Single() {0.256, 0, 0}, 1, 1, "F0")
        ' Each count is half a unit, so raw 200 reads 100.0. All four load axes (Fuel, Trim,
        ' Ignition and Knock) name this channel as their pair.
        EngineLoad = New Parameter("1305", "Engine Load", Parameter.ECUDataType.ECUSingle, New Single() {0.5, 0, 0}, 1, 1, "F1")
        ' It uses the same 0.256 scale as InjOpenLag. Raw 39 gives 9.984, which F0 prints as 10.
        Inj1OpenTime = New Parameter("1306", "Inj 1 Open Time (ms)", Parameter.ECUDataType.ECUSingle, New Single() {0.256, 0, 0}, 1, 1, "F0")
        ' 1/51.2 V per count means 256 counts span 5 V, so raw 128 reads 2.50 V. The MAF curve is
        ' paired with this channel.
        MAFSig = New Parameter("1307", "MAF Signal (V)", Parameter.ECUDataType.ECUSingle, New Single() {(1 / 51.2), 0, 0}, 1, 1, "F2")
        ' A gain of 1/1 with zero offset shows the raw count unchanged, so raw 37 reads 37.00.
        MAFAirflow = New Parameter("1308", "MAF Signal in (g/s)", Parameter.ECUDataType.ECUSingle, New Single() {(1 / 1), 0, 0}, 1, 1, "F2")
        ' The raw count is shown directly, and F0 prints raw 6 as 6.
        TPSR = New Parameter("1309", "Throttle Rate (0 to 6)", Parameter.ECUDataType.ECUSingle, New Single() {(1 / 1), 0, 0}, 1, 1, "F0")
        ' Gain and offset are zero and only the third entry is set. These are the same three
        ' values the Fuelling map at 8120 uses, so this logged value and the map cells go through
        ' one conversion.
        RequestedAFR = New Parameter("130A", "Map Requested (AFR)", Parameter.ECUDataType.ECUSingle, New Single() {0, 0, 1881.6}, 1, 1, "F1")
        ' The raw count is shown unscaled, as it is for the two fuel correction channels that
        ' follow.
        CoolantAFREnrichment = New Parameter("130B", "Coolant Fuel Enrichment", Parameter.ECUDataType.ECUSingle, New Single() {(1), 0, 0}, 1, 1, "F0")
        ' It shares the 1/51.2 V scale with MAFSig and both lambda extreme channels. Raw 51 gives
        ' 0.996 V, which F2 shows as 1.00.
        WideLambda = New Parameter("1310", "Lambda Signal (V)", Parameter.ECUDataType.ECUSingle, New Single() {(1 / 51.2), 0, 0}, 1, 1, "F2")
        FuellingTrimAverage = New Parameter("1311", "Average Lambda Fuel Correction", Parameter.ECUDataType.ECUSingle, New Single() {(1), 0, 0}, 1, 1, "F0")
        FineFuelTrim = New Parameter("1312", "Fine Learned Fuel Correction", Parameter.ECUDataType.ECUSingle, New Single() {(1), 0, 0}, 1, 1, "F0")
        ' At 100/256 per count, raw 128 reads 50.0 %. The calibration duty values use 0.3922
        ' instead, which is 100/255 rounded, so there raw 255 reads about 100 %.
        WastegateDuty = New Parameter("131E", "Wastegate Duty (%)", Parameter.ECUDataType.ECUSingle, New Single() {100 / 256, 0, 0}, 1, 1, "F1")
        IgnitionAdvanceLog = New Parameter("1323", "Ignition advance (deg)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' This channel sits at 1053, outside the 13xx block where most logged channels live. It is
        ' the one wrapped by the Ignition Timing logger entry.
        IgnitionTimingParam = New Parameter("1053", "Ignition Timing", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        FineIgnTrim = New Parameter("1328", "Fine Learned Ign Correction (deg)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' The scale is inverted: raw 0 reads 100 % and raw 255 reads 0 %. The throttle axes of the
        ' boost target and boost duty maps are paired with this channel.
        TPS = New Parameter("1329", "Throttle Position (%)", Parameter.ECUDataType.ECUSingle, New Single() {(-100 / 255), 100, 0}, 1, 1, "F1")
        ' Each count is 0.08 V, so raw 150 reads 12.0 V and raw 175 reads 14.0 V.
        BatteryVoltage = New Parameter("1335", "Battery Voltage (V)", Parameter.ECUDataType.ECUSingle, New Single() {8 / 100, 0, 0}, 1, 1, "F1")
        ' Each count is one degree, the same scale as the IATIgnRetard table cells. A logged
        ' retard value can therefore be read against a table cell without conversion.
        IATCorr = New Parameter("132F", "IAT Ignition Retard", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' A LinearConversion carries its own format string, so calls using one omit the "Fx"
        ' argument. Here each count is half a degree above -28 °C: raw 0 reads -28.0 and raw 100
        ' reads 22.0. The two IAT tables use this channel as their pair.
        IAT = New Parameter("1330", "Intake Air Temperature", Parameter.ECUDataType.ECUSingle, New LinearConversion(1 / 2, -28, 0, "F1"), 1, 1)
        ' At 1.2430081 per count, raw 100 gives 124.30081, which F0 prints as 124. The three speed
        ' limit bytes at 86c7 to 86c9 use the rounded factor 1.243.
        VehicleSpeed = New Parameter("1336", "Vehicle Speed (mph)", Parameter.ECUDataType.ECUSingle, New Single() {1.2430081, 0, 0}, 1, 1, "F0")
        ' Raw 0 reads -50 °C and raw 140 reads 90 °C.
        CoolantTemp = New Parameter("1337", "Coolant Temperature (deg C)", Parameter.ECUDataType.ECUSingle, New Single() {1, -50, 0}, 1, 1, "F1")
        ' Each count is 0.625 °C above -40: raw 64 reads 0 °C and raw 200 reads 85 °C. The idle
        ' target and ReInjection tables use this channel as their pair.
        CoolantTempForTables = New Parameter("1097", "Coolant Temperature for Tables (deg C)", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.625, -40, 0, "F0"), 1, 1)
        ' At 25 per count, raw 100 reads 2500 RPM; EngSpeed50 at 50 per count would read raw 100 as
        ' 5000. This channel, not EngSpeed50, is paired with every engine-speed axis and with the
        ' load limit table.
        EngSpeed = New Parameter("1338", "Engine Speed (25 RPM Step)", Parameter.ECUDataType.ECUSingle, New Single() {25, 0, 0}, 1, 1, "F0")
        EngSpeed50 = New Parameter("1072", "Eng Spd (50 RPM Step)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 1, 1, "F0")
        ' This channel and MinLambda below use the lambda signal's 1/51.2 V scale, so raw 128
        ' reads 2.50 V on all three.
        MaxLambda = New Parameter("133A", "Max Lambda (V)", Parameter.ECUDataType.ECUSingle, New Single() {(1 / 51.2), 0, 0}, 1, 1, "F2")
        MinLambda = New Parameter("133B", "Min Lambda (V)", Parameter.ECUDataType.ECUSingle, New Single() {(1 / 51.2), 0, 0}, 1, 1, "F2")
        ' 128 counts is the zero point: raw 0 reads -100 %, raw 128 reads 0.0 % and raw 192 reads
        ' +50 %.
        CoarseFuelTrim = New Parameter("133E", "Coarse Fuel Correction (%)", Parameter.ECUDataType.ECUSingle, New Single() {(100 / 128), (-100), 0}, 1, 1, "F1")
        ' Each count is 8, so raw 95 reads 760.00.
        BaroPress = New Parameter("1340", "Barometric Pressure (mmHg)", Parameter.ECUDataType.ECUSingle, New Single() {8, 0, 0}, 1, 1, "F2")
        ' Each count is 0.002 bar above 0.532: raw 0 reads 0.532 bar and raw 234 reads 1.000 bar.
        ' The boost limit table uses this channel as its pair.
        BaroPressForTables = New Parameter("1297", "Barometric Pressure for Tables (bar)", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.002, 0.532, 0, "F3"), 1, 1)
        ' No format argument is passed, so the display format comes from the shared
        ' BoostPressureConversion. The boost target cells and boost limit entries read through
        ' that same instance.
        ManifoldPress = New Parameter("1341", "Manifold Pressure in Bar", Parameter.ECUDataType.ECUSingle, BoostPressureConversion, 1, 1)

        ' The step number is shown as a raw count.
        IAMSearchStep = New Parameter("1352", "IAM Search Current Step", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        LoggedIgnAdvMultiplier = New Parameter("1353", "Ignition Advance Multiplier", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' These two are built among the logger channels, but they sit at 8Dxx calibration
        ' addresses. Only the IAM Control group uses them; the Data Logger does not.
        IAMAfterReset = New Parameter("8D97", "IAM After Reset", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' IAM Control lists IAMAfterReset first, even though this threshold sits at the lower
        ' address (8D7E, against 8D97).
        IAMIgnAdvThresh = New Parameter("8D7E", "IAM Ign Adv Thresh", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' This counter is read at 13AE, just below the fuel trim table at 13b0, and shown as a raw
        ' count.
        KnockEventCount = New Parameter("13AE", "Knock Event Counter", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")

        '--------Map Switching--------------------------------------------------------------------

        CurrentMapParam = New Parameter("2107", "Current Map", Parameter.ECUDataType.ECUSingle, New Single() {1, 1, 0}, 1, 1, "F0")
        ' This byte is shown raw. CurrentMapParam just above is different: its offset of 1 turns
        ' raw 0 into map 1 and raw 1 into map 2.
        ResetOnMapSwitchParam = New Parameter("2118", "Reset On Map Switch", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' The map-switch settings fill 2107 to 2120, in the same 21xx region as the MAFless byte
        ' at 2104 and the boost ceiling at 2105. The CEL flash byte at 211b sits between this
        ' enable byte and the first throttle word.
        MapSwitchEnableParam = New Parameter("211a", "Map Switch Enable", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' A word scaled by 1/1023: raw 1023 shows 1.0 and raw 512 shows about 0.5. The Ign Off
        ' threshold at 2120 is a byte scaled by 1/255 instead.
        IgnOnTP1 = New Parameter("211c", "Ign On Throttle Position 1", Parameter.ECUDataType.ECUDouble, New Single() {1 / 1023, 0, 0}, 1, 1, "F1")
        ' It is two bytes above IgnOnTP1 because both are words. The byte-wide Ign Off threshold
        ' follows directly at 2120.
        IgnOnTP2 = New Parameter("211e", "Ign On Throttle Position 2", Parameter.ECUDataType.ECUDouble, New Single() {1 / 1023, 0, 0}, 1, 1, "F1")
        ' At 1/255 per count with F2, raw 128 reads 0.50 and raw 255 reads 1.00.
        IgnOffTP = New Parameter("2120", "Ign Off Throttle Position", Parameter.ECUDataType.ECUSingle, New Single() {1 / 255, 0, 0}, 1, 1, "F2")
        ' The scale is the same 1/255 as the throttle threshold, but the format is F1, so raw 128
        ' shows as 0.5.
        CELFlashLengthParam = New Parameter("211b", "CEL Flash Length on Map Switch", Parameter.ECUDataType.ECUSingle, New Single() {1 / 255, 0, 0}, 1, 1, "F1")

        '--------Map Version Addresses------------------------------------------------------------

        IgnitionAdvanceAddress = "87c0"
        ' The four limit addresses step by 2 because the RPM parameters built from them are words.
        ' The restart address, 8470, lies 4 above the last limit rather than 2. The 0.35 set keeps
        ' the 2-byte stride, at 8360 to 8366.
        RpmLimit1Address = "8466"
        RpmLimit2Address = "8468"
        RpmLimit3Address = "846a"
        RpmLimit4Address = "846c"
        RpmRestartAddress = "8470"
        ' The two IAT table addresses are 16 apart, which fits the 16-entry byte tables built from
        ' them. The 0.35 pair, 8730 and 8740, keeps the same spacing.
        IATIgnRetardAddress = "8f00"
        IATFuelEnrichAddress = "8f10"
        ' This is the start of a 16-entry byte table: 88f0 to 88ff by default, and 88b0 to 88bf on
        ' 0.35.
        LoadLimitAddress = "88f0"
        speedLimit = True
        ' Firmware 0.35 places these tables at other addresses, so all nine version-dependent
        ' addresses and the speed-limit flag are switched here as one set. VB's And does not
        ' short-circuit, so both version getters are always called. The default set uses 8f00 for
        ' the IAT ignition retard table, while the 0.35 set uses 8f00 for the ignition advance
        ' map, so values from the two sets must never be mixed.
        If ECUHardware.Version.GetELRALIXMajorVersion() = 0 And ECUHardware.Version.GetELRALIXMinorVersion() = 35 Then
            IgnitionAdvanceAddress = "8f00"
            RpmLimit1Address = "8360"
            RpmLimit2Address = "8362"
            RpmLimit3Address = "8364"
            RpmLimit4Address = "8366"
            RpmRestartAddress = "86CD"
            IATIgnRetardAddress = "8730"
            IATFuelEnrichAddress = "8740"
            LoadLimitAddress = "88b0"
            speedLimit = False
        End If

        ' Each count on this word is 100/3276800. Raw 32768 reads 1.00, and raw 65535 gives
        ' 1.99997, which F2 shows as 2.00.
        injectorScaling = New Parameter("2122", "Injector Scale (%)", Parameter.ECUDataType.ECUDouble, New Single() {100 / 3276800, 0, 0}, 1, 1, "F2")
        ' This word at 800a is shown as its raw value. It is the only member of the MAF Sensor
        ' Scale group.
        MAFScale = New Parameter("800a", "MAF Scale", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F0")
        ' At 0.3922 per count, raw 51 gives 20.0, printed as 20 under F0. Byte 8909 lies just past
        ' the four boost error threshold bytes at 8904 to 8907.
        MinSolenoidDutyParam = New Parameter("8909", "Mimimum Boost Solenoid Duty (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 1, 1, "F0")
        ' This uses the same address and scaling as LoggedIgnAdvMultiplier but is a separate
        ' instance. This one is the editable IAM value in Knock Control; LoggedIgnAdvMultiplier is
        ' the logged IAM channel in the Data Logger.
        EditableIgnAdvMultiplier = New Parameter("1353", "Ignition Advance Multiplier", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0")
        ' Each count is 0.0425 bar above -1: raw 0 reads -1.000 and raw 100 reads 3.250.
        BoostCeilingParam = New MaxBoostParameter("2105", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.0425, -1, 0, "F3"))
        ' Raw 32768 reads 1.000.
        PerMapFuelScaleParam = New Parameter("8078", "Per Map Fuel Scale", Parameter.ECUDataType.ECUDouble, New Single() {1 / 32768, 0, 0}, 1, 1, "F3")

        '--------MAFless Mode-------------------------------------------------------

        MaflessSelect = New ByteSelectParameter(8452, "MAFless Enable")
        ' Only the byte values 0 and 1 are offered. This constructor takes a numeric address
        ' instead of a hex string. 8452 is 0x2104, beside the boost ceiling at 2105 and the
        ' current map at 2107.
        MaflessSelect.AddByteSelection("MAF Based Load", 0)
        ' This adds the second of the two selections. The ByteSelList group built later holds this
        ' ByteSelectParameter in place of a plain Parameter.
        MaflessSelect.AddByteSelection("MAFless (MAP Based Load)", 1)

        '--------IAT Sensor-----------------------------------------------
        IATGradient = New Parameter("2130", "IAT Sensor Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F0")
        ' This word at 2132 sits two above the gradient word at 2130. Both are shown as raw counts
        ' and are grouped only under the Mafless Only heading.
        IATOffset = New Parameter("2132", "IAT Sensor Offset", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F0")

        '--------IAT ----------------------------------------------------

        IATIgnRetard = New Parameter(IATIgnRetardAddress, "Ignition Retard (IAT)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 16, 1, "F0", IAT)
        ' At 1/128 per count with F2, raw 128 reads 1.00 and raw 160 reads 1.25.
        IATFuelEnrich = New Parameter(IATFuelEnrichAddress, "Fuel Enrichment (IAT)", Parameter.ECUDataType.ECUSingle, New Single() {1 / 128, 0, 0}, 16, 1, "F2", IAT)

        '--------RPM Limiting----------------------------------------

        RpmLimit1 = New Parameter(RpmLimit1Address, "RPM Limit 1 (RPM)", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000}, 1, 1, "F0")
        RpmLimit2 = New Parameter(RpmLimit2Address, "RPM Limit 2 (RPM)", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000}, 1, 1, "F0")
        RpmLimit3 = New Parameter(RpmLimit3Address, "RPM Limit 3 (RPM)", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000}, 1, 1, "F0")
        RpmLimit4 = New Parameter(RpmLimit4Address, "RPM Limit 4 (RPM)", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000}, 1, 1, "F0")
        ' Restart is the fifth member of Engine Speed Limit. Like the four limits, its address
        ' comes from the firmware check.
        RpmRestart = New Parameter(RpmRestartAddress, "RPM Restart (RPM)", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000}, 1, 1, "F0")

        '--------Speed Limiting-------------------------------------

        Speedlimita = New Parameter("86c7", "Speed Limit (MPH)", Parameter.ECUDataType.ECUSingle, New Single() {1.243, 0, 0}, 1, 1, "F0")
        SpeedLimitb = New Parameter("86c8", "Speed Limit (MPH)", Parameter.ECUDataType.ECUSingle, New Single() {1.243, 0, 0}, 1, 1, "F0")
        SpeedLimitc = New Parameter("86c9", "Speed Limit (MPH)", Parameter.ECUDataType.ECUSingle, New Single() {1.243, 0, 0}, 1, 1, "F0")

        '--------Boost Error--------------------------------------------------------------------------

        BoostErrorThresh1 = New Parameter("8904", "Boost Error Threshold 1", Parameter.ECUDataType.ECUSingle, BoostErrorConversion, 1, 1)
        BoostErrorThresh2 = New Parameter("8905", "Boost Error Threshold 2", Parameter.ECUDataType.ECUSingle, BoostErrorConversion, 1, 1)
        BoostErrorThresh3 = New Parameter("8906", "Boost Error Threshold 3", Parameter.ECUDataType.ECUSingle, BoostErrorConversion, 1, 1)
        BoostErrorThresh4 = New Parameter("8907", "Boost Error Threshold 4", Parameter.ECUDataType.ECUSingle, BoostErrorConversion, 1, 1)

        '--------MAP Sensor------------------------------------------------------------------------

        MAPSensorBoostGradient = New Parameter("2124", "MAP Sensor Boost Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1")
        ' The six MAP sensor words run from 2124 to 212e in steps of 2, gradient before offset for
        ' each of boost, baro and baro SSM. All six are shown raw with F1.
        MAPSensorBoostGradientOffset = New Parameter("2126", "MAP Sensor Boost Offset", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1")
        MAPSensorBaroGradient = New Parameter("2128", "MAP Sensor Baro Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1")
        MAPSensorBaroGradientOffset = New Parameter("212a", "MAP Sensor Baro Offset", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1")
        MAPSensorBaroSSMGradient = New Parameter("212c", "MAP Sensor Baro SSM Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1")
        MAPSensorBaroSSMGradientOffset = New Parameter("212e", "MAP Sensor Baro SSM Offset", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1")

        '--------Boost Dynamics-----------------------------------------------------------------

        ContinuousUnderBoostGainsParam = New Parameter("8930", "Continuous Under Boost Gains", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 4, 1, "F1")
        ' Each gain set is 4 bytes (4 by 1) at 0.3922 per count, so 8930, 8934, 8938 and 893c
        ' follow one another without gaps up to 893f. Raw 255 gives 100.0.
        BurstUnderBoostGainsParam = New Parameter("8934", "Burst Under Boost Gains", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 4, 1, "F1")
        ' The two over-boost gain sets pass Nothing explicitly as the paired channel. The two
        ' under-boost calls leave that argument out.
        ContinuousOverBoostGainsParam = New Parameter("8938", "Continuous Over Boost Gains", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 4, 1, "F1", Nothing)
        BurstOverBoostGainsParam = New Parameter("893c", "Burst Over Boost Gains", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 4, 1, "F1", Nothing)

        '--------MAF Calibration------------------------------------------------

        MAFCurve = New Parameter("8080", "MAF Curve (MAF Voltage)", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 64, "F0", MAFSig)

        '---Idle---
        IdleSpeedTarget = New Parameter("8A70", "Engine Speed Target at Idle (Coolant Temp)", Parameter.ECUDataType.ECUSingle, New Single() {12.5, 0, 0}, 16, 1, "F0", CoolantTempForTables)
        ' Each count is 25, so raw 4 reads 100. The idle target just above uses 12.5 per count, so
        ' its raw 64 reads 800. Both are 16-entry byte tables paired with CoolantTempForTables, at
        ' 8A70 and 8E80.
        ReInjectionParam = New Parameter("8E80", "ReInjection (Coolant Temp)", Parameter.ECUDataType.ECUSingle, New Single() {100 / 4, 0, 0}, 16, 1, "F0", CoolantTempForTables)

        '---Load Limit---
        LoadLimitParam = New Parameter(LoadLimitAddress, "Load Limit (Engine Speed)", Parameter.ECUDataType.ECUSingle, New Single() {1 / 2, 0, 0}, 16, 1, "F1", EngSpeed)

        '---BoostLimit ---
        BoostLimitParam = New Parameter("8918", "Boost Limit (Baro Press)", Parameter.ECUDataType.ECUSingle, BoostPressureConversion, 8, 1, BaroPressForTables)

        '---Fuel Map---
        Fuelling = New Parameter("8120", "Fuelling (AFR)", Parameter.ECUDataType.ECUSingle, New Single() {0, 0, 1881.6}, 16, 16, "F1")
        ' This axis is 16 bytes from 8100, at 50 RPM per count, so raw 60 reads 3000. The 64-word
        ' MAF curve at 8080 ends at 80ff just below it. The load axis at 8110 and the 16 by 16 map
        ' at 8120 follow with no gaps, so enlarging any of these would overlap the next.
        FuelEngSpeedAxis = New Parameter("8100", "Engine Speed (RPM)(Fuel)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 16, 1, "F0", EngSpeed)
        ' This is a single column of 16 bytes (1 by 16), one unit per count. Its length and the
        ' speed axis's length match the Fuelling map's 16 by 16 size.
        FuelLoadAxis = New Parameter("8110", "Engine Load ()(Fuel)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 16, "F0", EngineLoad)

        '---Fuel Trims---
        fuellingTrim = New Parameter("13b0", "Fuelling Trim (AFR)", Parameter.ECUDataType.ECUDouble, New Single() {100 / 32768, 0, 0}, 8, 8, "F2")
        ' The eight-byte speed axis at 8680 is followed by the eight-byte load axis at 8688. The
        ' trim table itself holds words at 13b0: 8 by 8 words make 128 bytes, which end at 142f,
        ' just below the knock table at 1430. At 100/32768 per count, raw 32768 reads 100.00 and
        ' raw 16384 reads 50.00.
        TrimEngSpeedAxis = New Parameter("8680", "Engine Speed (RPM)(Trim)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        TrimLoadAxis = New Parameter("8688", "Engine Load ()(Trim)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 8, "F0", EngineLoad)

        '---Ignition Base Map---
        BaseIgnition = New Parameter("8500", "Base Ignition (Degrees)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 16, 16, "F0")
        ' The ignition speed axis at 84d0 and the load axis at 84e0 are 16 bytes each, and the
        ' base map starts 16 bytes later at 8500. These two axis objects are also added to the
        ' Advance and Total maps. All three maps therefore share one pair of axes, and an axis
        ' edit shows in all three.
        IgnEngSpeedAxis = New Parameter("84d0", "Engine Speed (RPM)(Ignition))", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 16, 1, "F0", EngSpeed)
        IgnLoadAxis = New Parameter("84e0", "Engine Load ()(Ignition)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 16, "F0", EngineLoad)

        '---Ignition Advance---
        IgnitionAdvance = New Parameter(IgnitionAdvanceAddress, "Ignition Advance (Degrees)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 16, 16, "F0")

        '---Total Ignition---
        TotalIgnition = New DualParameter("8500", "Total Ignition (Degrees)", Parameter.ECUDataType.ECUSingle, New UnityConversion(), 16, 16, IgnitionAdvance, Nothing)

        '---Boost Target ---
        BoostTargetParam = New Parameter("8940", "Boost (Bar)", Parameter.ECUDataType.ECUSingle, BoostPressureConversion, 8, 8)
        ' This 8-byte axis at 8920 follows directly after the boost limit's 8 entries at 8918 to
        ' 891f. The throttle axis comes next at 8928. The 8 by 8 target map at 8940 covers 64
        ' bytes, ending at 897f.
        BoostEngSpeedAxis = New Parameter("8920", "Engine Speed (RPM)(Boost)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        ' At 0.3922 per count, raw 255 reads 100, and raw 128 gives 50.2, which F0 prints as 50.
        BoostThrottleAxis = New Parameter("8928", "Throttle (%)(Boost)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 1, 8, "F0", TPS)

        '---Boost Duty ---
        BoostDuty = New Parameter("89a0", "Boost Duty (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 8, 8, "F1")
        ' The duty map uses the same layout as the boost target: 8-byte axes at 8990 and 8998,
        ' then the 8 by 8 map at 89a0. Duty cells are 0.3922 per count with F1, so raw 51 reads
        ' 20.0.
        DutyEngSpeedAxis = New Parameter("8990", "Engine Speed (RPM)(Duty)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        DutyThrottleAxis = New Parameter("8998", "Throttle (%)(Duty)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 1, 8, "F0", TPS)

        '--------Knock Control--------------------------------------------------------------------------------

        KnockRetard = New Parameter("1430", "Knock (Degrees)", Parameter.ECUDataType.ECUSignedSingle, New Single() {0.25, 0, 0}, 8, 8, "F2")
        ' The knock axes are 8 bytes each, at 8700 and 8708. The knock table at 1430 is the only
        ' table here built with the ECUSignedSingle type, so its cells can hold negative counts.
        ' At 0.25 per count, 12 reads 3.00 and -4 reads -1.00.
        KnockEngSpeedAxis = New Parameter("8700", "Engine Speed (RPM)(Knock))", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        KnockLoadAxis = New Parameter("8708", "Engine Load ()(Knock)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 8, "F0", EngineLoad)

        '--------User Objects--------------------------------------------------------------------------

        BoostThresh = New UserObject("Boost Error Thresholds", UserObject.UserObjectType.OneDCollection, False)
        ' Thresholds are added in address order, from 8904 up to 8907.
        BoostThresh.Add(BoostErrorThresh1)
        BoostThresh.Add(BoostErrorThresh2)
        BoostThresh.Add(BoostErrorThresh3)
        BoostThresh.Add(BoostErrorThresh4)

        ' Each gain set is wrapped alone as a TwoDArray. The same layout type serves the 16-entry
        ' IAT, idle, ReInjection and load limit tables, the 8-entry boost limit and the 64-word
        ' MAF curve.
        ContinuousUnderBoostGains = New UserObject("Continuous Under Boost Gains", UserObject.UserObjectType.TwoDArray, False)
        ContinuousUnderBoostGains.Add(ContinuousUnderBoostGainsParam)

        BurstUnderBoostGains = New UserObject("Burst Under Boost Gains", UserObject.UserObjectType.TwoDArray, False)
        BurstUnderBoostGains.Add(BurstUnderBoostGainsParam)

        ContinuousOverBoostGains = New UserObject("Continuous Over Boost Gains", UserObject.UserObjectType.TwoDArray, False)
        ContinuousOverBoostGains.Add(ContinuousOverBoostGainsParam)

        BurstOverBoostGains = New UserObject("Burst Over Boost Gains", UserObject.UserObjectType.TwoDArray, False)
        BurstOverBoostGains.Add(BurstOverBoostGainsParam)

        ' The third argument is False for every group in this file except Current Map, Fuel Trims,
        ' Total Ignition Map and Knock Control Map.
        CurrentMap = New UserObject("Current Map", UserObject.UserObjectType.OneDValue, True)
        CurrentMap.Add(CurrentMapParam)

        ResetOnMapSwitch = New UserObject("Reset On Map Switch", UserObject.UserObjectType.OneDValue, False)
        ResetOnMapSwitch.Add(ResetOnMapSwitchParam)

        MapSwitchEnable = New UserObject("Map Switch Enable", UserObject.UserObjectType.OneDValue, False)
        MapSwitchEnable.Add(MapSwitchEnableParam)

        ' This is a OneDCollection, like the MAP sensor and limit groups: several single-value
        ' parameters under one label.
        MapSwitchTPThresholds = New UserObject("MAP Switch TP Thresholds", UserObject.UserObjectType.OneDCollection, False)
        ' These are added in display order, Ign Off first, which differs from address order (211c,
        ' 211e, 2120).
        MapSwitchTPThresholds.Add(IgnOffTP)
        MapSwitchTPThresholds.Add(IgnOnTP1)
        MapSwitchTPThresholds.Add(IgnOnTP2)

        CELFlashLength = New UserObject("Length of CEL pulse Map Switch", UserObject.UserObjectType.OneDValue, False)
        CELFlashLength.Add(CELFlashLengthParam)

        IATSensorParams = New UserObject("IAT Sensor Parameters", UserObject.UserObjectType.OneDCollection, False)
        IATSensorParams.Add(IATGradient)
        IATSensorParams.Add(IATOffset)

        PerMapFuelScale = New UserObject("Per Map Fuel Scale", UserObject.UserObjectType.OneDValue, False)
        PerMapFuelScale.Add(PerMapFuelScaleParam)

        ' This is the only ByteSelList group in the file. Its single member is the two-choice
        ' MAFless selector.
        MAFlessEnable = New UserObject("MAFless Enable", UserObject.UserObjectType.ByteSelList, False)
        MAFlessEnable.Add(MaflessSelect)

        ' The two IAT tables get separate TwoDArray groups, and both are placed only under Mafless
        ' Only.
        IgnitionRetard = New UserObject("Ignition Retard", UserObject.UserObjectType.TwoDArray, False)
        IgnitionRetard.Add(IATIgnRetard)

        FuelEnrich = New UserObject("Fuel Enrichment", UserObject.UserObjectType.TwoDArray, False)
        FuelEnrich.Add(IATFuelEnrich)

        BoostCeiling = New UserObject("Boost Ceiling", UserObject.UserObjectType.OneDValue, False)
        BoostCeiling.Add(BoostCeilingParam)

        ' This group wraps the 1 by 64 word curve paired with MAFSig. It appears only under the
        ' Sensors heading.
        MAF_Cal = New UserObject("MAF Calibration", UserObject.UserObjectType.TwoDArray, False)
        MAF_Cal.Add(MAFCurve)

        InjectorScaleUO = New UserObject("Injector Scale", UserObject.UserObjectType.OneDValue, False)
        InjectorScaleUO.Add(injectorScaling)

        IAMValue = New UserObject("IAM", UserObject.UserObjectType.OneDValue, False)
        IAMValue.Add(EditableIgnAdvMultiplier)

        MinSolenoidDuty = New UserObject("Minimum Solenoid Duty", UserObject.UserObjectType.OneDValue, False)
        MinSolenoidDuty.Add(MinSolenoidDutyParam)

        SpeedLimiting = New UserObject("Vehicle Speed Limit", UserObject.UserObjectType.OneDCollection, False)
        SpeedLimiting.Add(Speedlimita)
        SpeedLimiting.Add(SpeedLimitb)
        SpeedLimiting.Add(SpeedLimitc)

        ' The five members go in as limits 1 to 4 and then restart, matching their address order
        ' on both firmware sets.
        RPMLimiting = New UserObject("Engine Speed Limit", UserObject.UserObjectType.OneDCollection, False)
        RPMLimiting.Add(RpmLimit1)
        RPMLimiting.Add(RpmLimit2)
        RPMLimiting.Add(RpmLimit3)
        RPMLimiting.Add(RpmLimit4)
        RPMLimiting.Add(RpmRestart)

        IdleUO = New UserObject("Idle", UserObject.UserObjectType.TwoDArray, False)
        IdleUO.Add(IdleSpeedTarget)

        ReInjectionUO = New UserObject("ReInjection", UserObject.UserObjectType.TwoDArray, False)
        ReInjectionUO.Add(ReInjectionParam)

        LoadLimit = New UserObject("Load Limit", UserObject.UserObjectType.TwoDArray, False)
        LoadLimit.Add(LoadLimitParam)

        BoostLimit = New UserObject("Boost Limit", UserObject.UserObjectType.TwoDArray, False)
        BoostLimit.Add(BoostLimitParam)

        ' The six members are added in address order, from 2124 to 212e.
        MAPSensor = New UserObject("MAP Sensor", UserObject.UserObjectType.OneDCollection, False)
        MAPSensor.Add(MAPSensorBoostGradient)
        MAPSensor.Add(MAPSensorBoostGradientOffset)
        MAPSensor.Add(MAPSensorBaroGradient)
        MAPSensor.Add(MAPSensorBaroGradientOffset)
        MAPSensor.Add(MAPSensorBaroSSMGradient)
        MAPSensor.Add(MAPSensorBaroSSMGradientOffset)

        IAMControl = New UserObject("IAM Control", UserObject.UserObjectType.OneDCollection, False)
        IAMControl.Add(IAMAfterReset)
        IAMControl.Add(IAMIgnAdvThresh)

        MAFSensorParameters = New UserObject("MAF Sensor Scale", UserObject.UserObjectType.OneDValue, False)
        MAFSensorParameters.Add(MAFScale)

        ' All eight ThreeDMap groups add the value table first, then the engine-speed axis, then
        ' the load or throttle axis.
        FuelMap = New UserObject("Fuel Map", UserObject.UserObjectType.ThreeDMap, False)
        FuelMap.Add(Fuelling)
        FuelMap.Add(FuelEngSpeedAxis)
        FuelMap.Add(FuelLoadAxis)

        ' The trim table lives at 13b0 among the 13xx logger addresses rather than in the 8xxx
        ' calibration region. Its 8-entry axes sit at 8680 and 8688.
        FuelTrimUO = New UserObject("Fuel Trims", UserObject.UserObjectType.ThreeDMap, True)
        FuelTrimUO.Add(fuellingTrim)
        FuelTrimUO.Add(TrimEngSpeedAxis)
        FuelTrimUO.Add(TrimLoadAxis)

        IgnitionBaseMap = New UserObject("Ignition Base Map", UserObject.UserObjectType.ThreeDMap, False)
        IgnitionBaseMap.Add(BaseIgnition)
        IgnitionBaseMap.Add(IgnEngSpeedAxis)
        IgnitionBaseMap.Add(IgnLoadAxis)

        ' The advance table's address is the version-chosen one, while its axes are the fixed 84d0
        ' and 84e0 objects shared with the base map.
        IgnitionAdvanceMap = New UserObject("Ignition Advance Map", UserObject.UserObjectType.ThreeDMap, False)
        IgnitionAdvanceMap.Add(IgnitionAdvance)
        IgnitionAdvanceMap.Add(IgnEngSpeedAxis)
        IgnitionAdvanceMap.Add(IgnLoadAxis)

        ' The table in this group is the DualParameter built over 8500 with IgnitionAdvance
        ' attached. This view therefore depends on both the base table and the version-chosen
        ' advance table.
        IgnitionTotalMap = New UserObject("Total Ignition Map", UserObject.UserObjectType.ThreeDMap, True)
        IgnitionTotalMap.Add(TotalIgnition)
        IgnitionTotalMap.Add(IgnEngSpeedAxis)
        IgnitionTotalMap.Add(IgnLoadAxis)

        BoostTarget = New UserObject("Boost Target Map", UserObject.UserObjectType.ThreeDMap, False)
        BoostTarget.Add(BoostTargetParam)
        BoostTarget.Add(BoostEngSpeedAxis)
        BoostTarget.Add(BoostThrottleAxis)

        BoostDutyMap = New UserObject("Boost Duty Map", UserObject.UserObjectType.ThreeDMap, False)
        BoostDutyMap.Add(BoostDuty)
        BoostDutyMap.Add(DutyEngSpeedAxis)
        BoostDutyMap.Add(DutyThrottleAxis)

        ' Like the fuel trims, the knock table sits in the 13xx and 14xx range, at 1430, and not
        ' among the 87xx axes that index it.
        KnockControlMap = New UserObject("Knock Control Map", UserObject.UserObjectType.ThreeDMap, True)
        KnockControlMap.Add(KnockRetard)
        KnockControlMap.Add(KnockEngSpeedAxis)
        KnockControlMap.Add(KnockLoadAxis)

        '--------Tree--------------------------------------------------------------------------

        Fuel = New TreeObject("Fuel")
        ' Fuel collects the 8120 map, the two scale values at 2122 and 8078, the coolant-based
        ' ReInjection table and the 13b0 trims.
        Fuel.Add(FuelMap)
        Fuel.Add(InjectorScaleUO)
        Fuel.Add(PerMapFuelScale)
        Fuel.Add(ReInjectionUO)
        Fuel.Add(FuelTrimUO)

        Ignition = New TreeObject("Ignition")
        Ignition.Add(IgnitionBaseMap)
        Ignition.Add(IgnitionAdvanceMap)
        Ignition.Add(IgnitionTotalMap)

        Boost = New TreeObject("Boost")
        Boost.Add(BoostTarget)
        Boost.Add(BoostDutyMap)
        ' This MAPSensor object is also added to Sensors. In the same way, BoostLimit also appears
        ' under Limits, MinSolenoidDuty under Actuators, and CELFlashLength under Map Switching.
        ' Each is one object in two groups, so an edit made through either group shows in both.
        Boost.Add(MAPSensor)
        Boost.Add(BoostLimit)
        Boost.Add(MinSolenoidDuty)
        Boost.Add(BoostCeiling)

        ' Everything under this heading comes from the 8904 to 893f block: the four threshold
        ' bytes and the four 4-byte gain sets.
        TDynamics = New TreeObject("Turbo Dynamics")
        TDynamics.Add(BoostThresh)
        TDynamics.Add(ContinuousUnderBoostGains)
        TDynamics.Add(BurstUnderBoostGains)
        TDynamics.Add(ContinuousOverBoostGains)
        TDynamics.Add(BurstOverBoostGains)

        ' This heading holds the enable byte at 2104, the IAT sensor words at 2130 and 2132, and
        ' the two IAT tables whose addresses depend on firmware.
        MaflessOnly = New TreeObject("Mafless Only")
        MaflessOnly.Add(MAFlessEnable)
        MaflessOnly.Add(IATSensorParams)
        MaflessOnly.Add(IgnitionRetard)
        MaflessOnly.Add(FuelEnrich)

        IdleMaps = New TreeObject("Idle")
        IdleMaps.Add(IdleUO)

        ' This heading holds the knock table, the editable IAM at 1353, and the IAM Control pair
        ' at 8D97 and 8D7E.
        Knock = New TreeObject("Knock Control")
        Knock.Add(KnockControlMap)
        Knock.Add(IAMValue)
        Knock.Add(IAMControl)

        Sensors = New TreeObject("Sensors")
        Sensors.Add(MAPSensor)
        Sensors.Add(MAFSensorParameters)
        Sensors.Add(MAF_Cal)

        ' Limits is filled in this order: RPM, then speed when allowed, then load, then boost. On
        ' 0.35 the load limit follows RPM directly.
        Limits = New TreeObject("Limits")
        Limits.Add(RPMLimiting)
        ' On firmware 0.35 the speed limit group is left out of the tree. Its three parameters are
        ' still built, at the fixed addresses 86c7 to 86c9.
        If speedLimit Then
            Limits.Add(SpeedLimiting)
        End If
        Limits.Add(LoadLimit)
        Limits.Add(BoostLimit)

        Actuators = New TreeObject("Actuators")
        Actuators.Add(MinSolenoidDuty)

        CEL = New TreeObject("CEL")
        CEL.Add(CELFlashLength)
        ' A new helper is created on every call and used only for the single method call that
        ' follows.
        New4GCommon = New CreateSSMUserObject9296()
        ' The object returned here is appended to CEL after the map-switch flash length.
        CEL.Add(New4GCommon.CreateSSMUserObject())

        ' This heading gathers the map-switch settings stored from 2107 to 2120.
        MapSwitching = New TreeObject("Map Switching")
        MapSwitching.Add(CurrentMap)
        MapSwitching.Add(MapSwitchEnable)
        MapSwitching.Add(ResetOnMapSwitch)
        MapSwitching.Add(CELFlashLength)
        MapSwitching.Add(MapSwitchTPThresholds)

        '--- Logger Parameters ---

        SSMLogTable = New Parameter("2200", "SSM Log Table", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, &H1F, 1, "F0")
        ' The table at 2200 holds &H1F by 1 words, which is 31 entries or 62 bytes, ending at
        ' 223d. This is the only LogParam group that holds a table rather than one channel.
        Dim LogParameters As New UserObject("Table Logger", UserObject.UserObjectType.LogParam, False)

        LogParameters.Add(SSMLogTable)

        '-------------------Data Logger-----------------------------------------------------

        InjectorOpeningTimes = New UserObject("Injector Opening Time (ms)", UserObject.UserObjectType.LogParam, False)
        ' Each Data Logger group below is a LogParam wrapping one channel built in the logger
        ' block near the top. The group label and the channel's own label are separate strings.
        InjectorOpeningTimes.Add(InjOpenTime)

        InjectorOpeningLag = New UserObject("Injector Opening Lag (ms)", UserObject.UserObjectType.LogParam, False)
        InjectorOpeningLag.Add(InjOpenLag)

        LoadVal = New UserObject("Engine Load", UserObject.UserObjectType.LogParam, False)
        LoadVal.Add(EngineLoad)

        Injector1OpeningTime = New UserObject("Injector 1 Opening Time (ms)", UserObject.UserObjectType.LogParam, False)
        Injector1OpeningTime.Add(Inj1OpenTime)

        ' Chr(176) gives the degree sign under the usual Windows-1252 code page.
        IgnitionTiming = New UserObject("Ignition Timing (" & Chr(176) & ")", UserObject.UserObjectType.LogParam, False)
        IgnitionTiming.Add(IgnitionTimingParam)

        MAFSignal = New UserObject("MAF Signal", UserObject.UserObjectType.LogParam, False)
        MAFSignal.Add(MAFSig)

        MAFMeasure = New UserObject("MAF Measure", UserObject.UserObjectType.LogParam, False)
        MAFMeasure.Add(MAFAirflow)

        ThrottleRate = New UserObject("Throttle Rate", UserObject.UserObjectType.LogParam, False)
        ThrottleRate.Add(TPSR)

        CurrentAFR = New UserObject("Current AFR", UserObject.UserObjectType.LogParam, False)
        CurrentAFR.Add(RequestedAFR)

        TempCorrection = New UserObject("Temp Correction (" & Chr(176) & "C)", UserObject.UserObjectType.LogParam, False)
        TempCorrection.Add(CoolantAFREnrichment)

        LambdaSignal = New UserObject("Lambda Signal", UserObject.UserObjectType.LogParam, False)
        LambdaSignal.Add(WideLambda)

        AvgCLFuelCorrection = New UserObject("Avg CL Fuel Correction", UserObject.UserObjectType.LogParam, False)
        AvgCLFuelCorrection.Add(FuellingTrimAverage)

        FineFuelCorrection = New UserObject("Fine Fuel Correction", UserObject.UserObjectType.LogParam, False)
        FineFuelCorrection.Add(FineFuelTrim)

        WastegateDutyLog = New UserObject("Wastegate Duty (%)", UserObject.UserObjectType.LogParam, False)
        WastegateDutyLog.Add(WastegateDuty)

        FineIgnCorrection = New UserObject("Fine Ign Correction (" & Chr(176) & "C)", UserObject.UserObjectType.LogParam, False)
        FineIgnCorrection.Add(FineIgnTrim)

        ' The same TPS object is also the pair of both throttle axes, so this logger entry and
        ' those axes refer to one Parameter.
        PercentThrottlePosition = New UserObject("Throttle Position (%)", UserObject.UserObjectType.LogParam, False)
        PercentThrottlePosition.Add(TPS)

        IntakeAirTemp = New UserObject("Intake Air Temperature (" & Chr(176) & "C)", UserObject.UserObjectType.LogParam, False)
        IntakeAirTemp.Add(IAT)

        IATIgnRetardLog = New UserObject("IAT Ignition Retard (" & Chr(176) & ")", UserObject.UserObjectType.LogParam, False)
        IATIgnRetardLog.Add(IATCorr)

        VehicleSpeedLog = New UserObject("Vehicle Speed (mph)", UserObject.UserObjectType.LogParam, False)
        VehicleSpeedLog.Add(VehicleSpeed)

        ECT = New UserObject("Coolant Temp (" & Chr(176) & "C)", UserObject.UserObjectType.LogParam, False)
        ECT.Add(CoolantTemp)

        ' This wraps the coolant channel at 1097, the one paired with the idle and ReInjection
        ' tables. It is a separate channel from the plain coolant channel at 1337 above.
        CoolantLUT = New UserObject("Coolant Temp (LUT)", UserObject.UserObjectType.LogParam, False)
        CoolantLUT.Add(CoolantTempForTables)

        EngSpeedLog = New UserObject("Engine Speed (25 rpm step)", UserObject.UserObjectType.LogParam, False)
        EngSpeedLog.Add(EngSpeed)

        EngSpeed50Log = New UserObject("Engine Speed (50 rpm step)", UserObject.UserObjectType.LogParam, False)
        EngSpeed50Log.Add(EngSpeed50)

        MaxLambdaLog = New UserObject("Max Lambda", UserObject.UserObjectType.LogParam, False)
        MaxLambdaLog.Add(MaxLambda)

        MinLambdaLog = New UserObject("Min Lambda", UserObject.UserObjectType.LogParam, False)
        MinLambdaLog.Add(MinLambda)

        CoarseFuel = New UserObject("Coarse Fuel", UserObject.UserObjectType.LogParam, False)
        CoarseFuel.Add(CoarseFuelTrim)

        BaroPressure = New UserObject("Barometric Pressure (Bar)", UserObject.UserObjectType.LogParam, False)
        BaroPressure.Add(BaroPress)

        BaroPressLUT = New UserObject("Barometric Pressure (LUT)", UserObject.UserObjectType.LogParam, False)
        BaroPressLUT.Add(BaroPressForTables)

        ' ManifoldPress carries the shared BoostPressureConversion, so this entry reads on the
        ' same scale as the boost target cells and the boost limit entries.
        ManifoldPressure = New UserObject("Manifold Pressure (Bar)", UserObject.UserObjectType.LogParam, False)
        ManifoldPressure.Add(ManifoldPress)

        IAMSearchStepLog = New UserObject("IAM Search Step", UserObject.UserObjectType.LogParam, False)
        IAMSearchStepLog.Add(IAMSearchStep)

        IAM = New UserObject("IAM", UserObject.UserObjectType.LogParam, False)
        IAM.Add(LoggedIgnAdvMultiplier)

        BatteryVoltageLog = New UserObject("Battery Voltage (V)", UserObject.UserObjectType.LogParam, False)
        BatteryVoltageLog.Add(BatteryVoltage)

        KnockCount = New UserObject("Cyclical Knock Count", UserObject.UserObjectType.LogParam, False)
        KnockCount.Add(KnockEventCount)

        ' This heading is declared here with As New rather than in the top block. The Add calls
        ' below run in a different order from the order the channels were constructed.
        Dim DataLogger As New TreeObject("Data Logger")
        DataLogger.Add(EngSpeedLog)
        DataLogger.Add(EngSpeed50Log)
        DataLogger.Add(LoadVal)
        DataLogger.Add(PercentThrottlePosition)
        DataLogger.Add(ManifoldPressure)
        DataLogger.Add(WastegateDutyLog)
        DataLogger.Add(IntakeAirTemp)
        DataLogger.Add(IATIgnRetardLog)
        DataLogger.Add(IgnitionTiming)
        DataLogger.Add(MAFSignal)
        DataLogger.Add(ThrottleRate)
        DataLogger.Add(CurrentAFR)
        DataLogger.Add(TempCorrection)
        DataLogger.Add(LambdaSignal)
        DataLogger.Add(AvgCLFuelCorrection)
        DataLogger.Add(FineFuelCorrection)
        DataLogger.Add(FineIgnCorrection)
        DataLogger.Add(VehicleSpeedLog)
        DataLogger.Add(ECT)
        DataLogger.Add(CoolantLUT)
        DataLogger.Add(MaxLambdaLog)
        DataLogger.Add(MinLambdaLog)
        DataLogger.Add(CoarseFuel)
        DataLogger.Add(BaroPressure)
        DataLogger.Add(BaroPressLUT)
        DataLogger.Add(IAMSearchStepLog)
        DataLogger.Add(IAM)
        DataLogger.Add(KnockCount)

        DataLogger.Add(LogParameters)
        ' The Data Logger tree is registered with the log store here and is also returned as the
        ' last group. The same channel objects therefore serve both the logger and the editor
        ' tree. The Table Logger was added last, after every single channel.
        ECUHardware.DataLog.LogStore.UISetLogParameterMap(DataLogger)

        ' The thirteen headings go into the Collection in this order, so index 1 is Fuel and index
        ' 13 is the Data Logger. Mafless Only lands ninth, after Actuators, although it was built
        ' earlier.
        Colls.Add(Fuel)
        Colls.Add(Ignition)
        Colls.Add(Boost)
        Colls.Add(TDynamics)
        Colls.Add(Knock)
        Colls.Add(Sensors)
        Colls.Add(Limits)
        Colls.Add(Actuators)
        Colls.Add(MaflessOnly)
        Colls.Add(IdleMaps)
        Colls.Add(CEL)
        Colls.Add(MapSwitching)
        Colls.Add(DataLogger)

        ' The function has no As clause, so its return type is Object and the Collection reaches
        ' callers typed as Object.
        Return Colls

    End Function
End Class
