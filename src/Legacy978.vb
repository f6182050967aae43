''' <summary>
''' Builds one ECU calibration definition as a 1-based Collection of TreeObject groups and returns
''' it. It starts by declaring every Parameter: a hex address, a label, a data type, a scaling
''' (either a three-slot Single array with a format string, or a conversion object), a column count,
''' a row count and an optional linked Parameter. It then wraps these Parameters in UserObjects
''' chosen by kind (OneDValue, OneDCollection, TwoDArray, ThreeDMap, LogParam), nests the
''' UserObjects in TreeObjects, and adds the trees to the collection in a fixed order. Several
''' Parameter and UserObject instances are deliberately placed in more than one container. The Data
''' Logger tree is also handed to LogStore before the collection is returned.
''' </summary>
Public Class Legacy978

    ''' <summary>
    ''' The result is declared As Object, so callers must cast it to
    ''' Microsoft.VisualBasic.Collection before indexing it. Each call creates every Parameter,
    ''' UserObject and TreeObject anew, and each call also passes a new Data Logger tree to
    ''' LogStore.UISetLogParameterMap.
    ''' </summary>
    Public Function Create_Legacy97_8_Definition() As Object
#Region "  Conversion Initialisation  "
    ' Stays empty until the end of the method, once every tree is complete. The order of its Add
    ' calls fixes the item indices, starting at 1.
    Dim mapCollection As New Collection()
    ' Only fineIgnCorr uses this instance. ecu_total_ignition creates its own UnityConversion
    ' instead.
    Dim unityConv As New UnityConversion()
    ' One shared conversion object serves every boost-pressure entry: ManifoldAirPressure,
    ' Code66Boost, TwinMaxBst, SingleMaxBst, OverBoostFuelCutMAPThresh, Step1Map, CancelMap,
    ' Index0Thresh to Index3Thresh, and both boost target tables. Any change to this object
    ' therefore reaches all of them at once.
    Dim cnvBoost9798 As New BoostConversion(-1)
#End Region

#Region "  Parameter Initialisation L94  "
    ' Parameter argument order is: address, label, data type, scaling array, columns, rows, format
    ' and linked Parameter. Nothing as the last argument means no link. Single-width live values
    ' sit at consecutive addresses, as with 0f02 and 0f03 here.
    Dim InjOpenTime As New Parameter("0f02", "Inj Open Time (ms)", Parameter.ECUDataType.ECUSingle, New Single() {0.256, 0, 0}, 1, 1, "F0", Nothing)
    Dim InjOpenLag As New Parameter("0f03", "Inj Opening Lag (ms)", Parameter.ECUDataType.ECUSingle, New Single() {0.256, 0, 0}, 1, 1, "F0", Nothing)

    ' Five places link to EngLoad: the fuel, trim, ignition and knock load axes, and
    ' TwinPrimTimerLoad. Its address and scaling therefore affect far more than its log entry.
    Dim EngLoad As New Parameter("0f05", "Engine Load", Parameter.ECUDataType.ECUSingle, New Single() {0.5, 0, 0}, 1, 1, "F1", Nothing)
    Dim Inj1OpenTime As New Parameter("0f06", "Inj 1 Open Time (ms)", Parameter.ECUDataType.ECUSingle, New Single() {0.256, 0, 0}, 1, 1, "F0", Nothing)
    ' 4.0/204.8 works out to 0.01953125, which is 1/51.2. Maf, Lambda, LambdaMax and LambdaMin use
    ' the same factor. Only the format differs: Maf uses F0 and the rest use F2. MafCurve uses
    ' MafV as its linked Parameter.
    Dim MafV As New Parameter("0f07", "MAF Signal (V)", Parameter.ECUDataType.ECUSingle, New Single() {4.0 / 204.8, 0, 0}, 1, 1, "F2", Nothing)
    Dim Maf As New Parameter("0f08", "MAF Signal in g/sec", Parameter.ECUDataType.ECUSingle, New Single() {4.0 / 204.8, 0, 0}, 1, 1, "F0", Nothing)
    Dim ThrRa As New Parameter("0f09", "Throttle Rate (0 to 6)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    ' This scaling puts its value in the third slot ({0, 0, 1881.6}), while most entries use the
    ' first. fuel_map uses an identical array, and the RPM limits use the same third-slot shape,
    ' so keep the logged value and the fuel table in step.
    Dim MapFuel As New Parameter("0f0A", "Map Requested AFR", Parameter.ECUDataType.ECUSingle, New Single() {0, 0, 1881.6}, 1, 1, "F1", Nothing)
    Dim FuelCorrClntEnr As New Parameter("0f0B", "Coolant Fuel Enrichment", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim Lambda As New Parameter("0f10", "Lambda Signal (V)", Parameter.ECUDataType.ECUSingle, New Single() {4.0 / 204.8, 0, 0}, 1, 1, "F2", Nothing)
    Dim aveFuelCorr As New Parameter("0f11", "Average Lambda Fuel Corr.", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim fnFuelCorr As New Parameter("0f12", "Fine Learned Fuel Corr.", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    ' 100/256 = 0.390625. ISU, WG and ThrotPos use this factor, while the duty and throttle tables
    ' further down use 100/255 (about 0.39216) or its rounded literal 0.3922.
    Dim ISU As New Parameter("0f14", "ISU Valve Duty (%)", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 256.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim WG As New Parameter("0f1E", "Wastegate Duty Cycle (%)", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 256.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim ign As New Parameter("0f23", "Ignition advance (deg)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    ' This overload takes a conversion object in place of the scaling array and has no separate
    ' format argument. The boost and LinearConversion entries use the same overload.
    Dim fineIgnCorr As New Parameter("0f28", "Fine Learned Ign Corr.", Parameter.ECUDataType.ECUSingle, unityConv, 1, 1, Nothing)
    ' ThrotPos is the linked Parameter for all four throttle axes: both boost target maps and both
    ' WG duty maps.
    Dim ThrotPos As New Parameter("0f29", "Throttle Position (%)", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 256.0, 0, 0}, 1, 1, "F1", Nothing)
    ' The format "F1" is passed inside the LinearConversion rather than as its own argument.
    ' ItIgnRet and ITFuelEnrich both use this Parameter as their link.
    Dim itAirTemp As New Parameter("0F30", "Intake Air Temperature", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.5, -28, 0, "F1"), 1, 1, Nothing)
    Dim BattV As New Parameter("0F35", "Battery Voltage (V)", Parameter.ECUDataType.ECUSingle, New Single() {0.08, 0, 0}, 1, 1, "F1", Nothing)
    Dim VehicleSpeed As New Parameter("0f36", "Vehicle Speed (km/h)", Parameter.ECUDataType.ECUSingle, New Single() {2, 0, 0}, 1, 1, "F0", Nothing)
    ' Only this entry and crsFuelCorr put a non-zero value in the second slot: -50 here and -100
    ' there.
    Dim coolantTemp As New Parameter("0f37", "Coolant Temperature (deg C)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, -50, 0}, 1, 1, "F1", Nothing)
    ' This value lives at 0691, away from the 0fxx live block. ReinjTemp links to it, and it is
    ' logged separately as Coolant Temp (LUT).
    Dim coolantLUT As New Parameter("0691", "Coolant Temperature for Tables (deg C)", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.625, -40, 0, "F0"), 1, 1, Nothing)
    ' EngRpm uses a factor of 25.0, while the RPM axes of the fuel, trim, ignition, knock, boost
    ' and WG maps use 50.0. It is the linked Parameter for those axes and also for LoadLimit,
    ' TwinMaxBst, TwinPrimLoadThresh and PrepTwinLoadThresh.
    Dim EngRpm As New Parameter("0F38", "Engine Speed (RPM)", Parameter.ECUDataType.ECUSingle, New Single() {25.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim LambdaMax As New Parameter("0f3A", "Max Lambda (V)", Parameter.ECUDataType.ECUSingle, New Single() {4.0 / 204.8, 0, 0}, 1, 1, "F2", Nothing)
    Dim LambdaMin As New Parameter("0f3B", "Min Lambda in (V)", Parameter.ECUDataType.ECUSingle, New Single() {4.0 / 204.8, 0, 0}, 1, 1, "F2", Nothing)
    ' 25/32 = 0.78125, the same value that 100/2^7 gives for the SF tables further down.
    Dim crsFuelCorr As New Parameter("0f3E", "Coarse Fuel Correction (%)", Parameter.ECUDataType.ECUSingle, New Single() {25.0 / 32.0, -100, 0}, 1, 1, "F1", Nothing)
    Dim AirPressure As New Parameter("0f40", "Barometric Pressure (mmHg)", Parameter.ECUDataType.ECUSingle, New Single() {8.0, 0, 0}, 1, 1, "F2", Nothing)
    ' Five 8-column tables link to this Parameter: Code66Boost, TwinMaxBst2, SingleMaxBst,
    ' TwinPrimSF and PrepTwinSF.
    Dim AirPressLUT As New Parameter("0877", "Barometric Pressure for Tables (bar)", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.002, 0.532, 0, "F3"), 1, 1, Nothing)
    Dim ManifoldAirPressure As New Parameter("08ac", "Manifold Pressure in Bar", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 1, 1, Nothing)
    ' The MaxBoostParameter subclass is built from only an address, a type and a conversion; no
    ' label or dimensions are passed here. It is declared As Parameter so that BoostCeilingCol can
    ' take it like any other entry. Address 4005 sits between MapSwitchEnabled (4004) and
    ' MapSwitchThres1 (4006).
    Dim MaxManBoost As Parameter = New MaxBoostParameter("4005", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.0425, -1, 0, "F2"))
    Dim BDiff As New Parameter("0f52", "Differential Pressure in units?", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim IAM_SrchStep As New Parameter("0d82", "IAM Search Current Step", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    ' This instance feeds the IAM log entry. ignTrimC, declared below with the same address and
    ' arguments, is the one placed in the IAM OneDValue group.
    Dim ignTrim As New Parameter("0d83", "Ignition Advance Multiplier", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim IgnAdv As New Parameter("064d", "True Ignition", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim EV_Duty As New Parameter("0f55", "Exhaust Valve Duty Cycle", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim Vref As New Parameter("0f50", "A/D Channel 8", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim Vign As New Parameter("0f51", "A/D Channel 7", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim CyclKCount As New Parameter("0F31", "Knock Event Counter", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    ' In .NET numeric formatting, "X2" shows an integer as at least two hex digits. Five entries
    ' use it: FpcsFlags, FpcsFlags2, SolFlags, Err_092B and Err_092C.
    Dim FpcsFlags As New Parameter("076B", "Boost Flags 076B", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "X2", Nothing)
    Dim FpcsFlags2 As New Parameter("088F", "Boost Flags 088F", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "X2", Nothing)
    Dim SolFlags As New Parameter("0F46", "Solenoid Status 0F46", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "X2", Nothing)
    Dim Err_092B As New Parameter("092B", "SSM Error 092B", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "X2", Nothing)
    Dim Err_092C As New Parameter("092C", "SSM Error 092C", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "X2", Nothing)
    Dim VodTableLkup As New Parameter("0F4A", "VOD Table Lookup", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim VodTableRpm As New Parameter("0F4B", "VOD Scaled Engine Speed", Parameter.ECUDataType.ECUSingle, New Single() {25.0, 0, 0}, 1, 1, "F0", Nothing)

    ' The 40xx block holds map-switch settings packed end to end. 4002, 4003 and 4004 are singles,
    ' 4005 is MaxManBoost, 4006 and 4008 are doubles, 400a and 400b are singles, 400c is a double
    ' covering 400c to 400d, and 400e is a single. Resizing any one entry shifts the addresses of
    ' its neighbours.
    Dim CurrentMap As New Parameter("4002", "Current Map", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim ResetOnMapSwitch As New Parameter("4003", "Reset On Map Switch", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim MapSwitchEnabled As New Parameter("4004", "Map Switch Enable", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim maxboost As New Parameter("148E", "Maximum Required Boost", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    ' 256/262144 = 1/1024, about 0.000977 per count. Thres1 and Thres2 are ECUDouble and sit two
    ' addresses apart, at 4006 and 4008.
    Dim MapSwitchThres1 As New Parameter("4006", "Map Switch Thres 1", Parameter.ECUDataType.ECUDouble, New Single() {256.0 / 262144.0, 0, 0}, 1, 1, "F2", Nothing)
    Dim MapSwitchThres2 As New Parameter("4008", "Map Switch Thres 2", Parameter.ECUDataType.ECUDouble, New Single() {256.0 / 262144.0, 0, 0}, 1, 1, "F2", Nothing)
    ' 1/255 is about 0.003922 per count, and the value is shown with F2.
    Dim MapSwitchThresTP As New Parameter("400a", "Map Switch Thres Ign", Parameter.ECUDataType.ECUSingle, New Single() {1.0 / 255.0, 0, 0}, 1, 1, "F2", Nothing)
    ' 1/510 is about 0.001961, exactly half the throttle threshold factor just above.
    Dim MapSwitchCELFlashLength As New Parameter("400b", "CEL Flash Length on Map Switch", Parameter.ECUDataType.ECUSingle, New Single() {1.0 / 510.0, 0, 0}, 1, 1, "F1", Nothing)
    ' 1/32768 is about 0.0000305. PerMapFuelScale at 102a uses the same factor, shown with F3.
    Dim InjScale As New Parameter("400c", "Injector Scale", Parameter.ECUDataType.ECUDouble, New Single() {1.0 / 32768.0, 0, 0}, 1, 1, "F2", Nothing)
    Dim Mafless As New Parameter("400e", "MAFless Enable", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)

    ' Eight doubles, two addresses apart, fill 4018 to 4027 as gradient and offset pairs. ITCol
    ' takes the IAT pair, and MapCal takes the three MAP pairs in the order they are declared
    ' here.
    Dim IntTempGrad As New Parameter("4018", "IAT Sensor Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim IntTempOff As New Parameter("401a", "IAT Sensor Offset", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim MapBoostGrad As New Parameter("401c", "MAP Sensor Boost Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim MapBoostOff As New Parameter("401e", "MAP Sensor Boost Offset", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim MapBaroGrad As New Parameter("4020", "MAP Sensor Baro Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim MapBaroOff As New Parameter("4022", "MAP Sensor Baro Offset", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim MapBaroSsmGrad As New Parameter("4024", "MAP Sensor Baro SSM Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim MapBaroSsmOff As New Parameter("4026", "MAP Sensor Baro SSM Offset", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F1", Nothing)
    ' EnableTurboTrans is the only member of PrepTwinScalingColl.
    Dim EnableTurboTrans As New Parameter("402F", "Enable Turbo Trans Scaling", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    ' This duplicates ignTrim at 0d83 with identical arguments. The IAM OneDValue group holds this
    ' instance, while ignTrim goes to the logger, so each container owns its own object.
    Dim ignTrimC As New Parameter("0d83", "Ignition Advance Multiplier", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)

    'knock maps
    Dim KnockAfterReset As New Parameter("1D97", "IAM After Reset", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim KnockIAM As New Parameter("1D7E", "IAM Ign Adv Thresh", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)

    ' MafSenScale wraps this double as a OneDValue under Sensors.
    Dim MAF_scale As New Parameter("100a", "MAF Scale", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)

    Dim PerMapFuelScale As New Parameter("102a", "Per Map Fuel Scale", Parameter.ECUDataType.ECUDouble, New Single() {1.0 / 32768.0, 0, 0}, 1, 1, "F3", Nothing)
    Dim iFuelOff As New Parameter("1039", "CL Fuelling Disable", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 1, "F0", Nothing)

    ' Each limit is a double with third-slot scaling, like MapFuel. RpmLimit1 and RpmLimit2 are
    ' four addresses apart, and RpmLimit3 and RpmLimit4 are two apart. rpmSpeedLimitCol takes
    ' RpmLimit1 to RpmLimit4 in order.
    Dim RpmLimit1 As New Parameter("1418", "RPM Limit 1", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000.0}, 1, 1, "F0", Nothing)
    Dim RpmLimit2 As New Parameter("141C", "RPM Limit 2", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000.0}, 1, 1, "F0", Nothing)
    Dim RpmLimit3 As New Parameter("185C", "RPM Limit 3", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000.0}, 1, 1, "F0", Nothing)
    Dim RpmLimit4 As New Parameter("185E", "RPM Limit 4", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000.0}, 1, 1, "F0", Nothing)
    Dim RpmRestart As New Parameter("2BAA", "RPM Restart", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 120000000.0}, 1, 1, "F0", Nothing)
    ' Three consecutive singles at 16c7 to 16c9, each with factor 1.243 and whole-number format.
    ' They go to vehicleSpeedLimitCol in that order.
    Dim SpeedLimit1 As New Parameter("16c7", "Speed Limit 1 in MPH", Parameter.ECUDataType.ECUSingle, New Single() {1.243, 0, 0}, 1, 1, "F0", Nothing)
    Dim SpeedLimit2 As New Parameter("16c8", "Speed Limit 2 in MPH", Parameter.ECUDataType.ECUSingle, New Single() {1.243, 0, 0}, 1, 1, "F0", Nothing)
    Dim SpeedLimit3 As New Parameter("16c9", "Speed Limit 3 in MPH", Parameter.ECUDataType.ECUSingle, New Single() {1.243, 0, 0}, 1, 1, "F0", Nothing)

    ' There are 64 ECUDouble entries at 1080. At two addresses per cell, the curve fills
    ' 1080..10FF and ends where fuel_map_rpm begins at 1100.
    Dim MafCurve As New Parameter("1080", "MAF Curve (MAF Voltage)", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 1, 64, "F0", MafV)

    ' Sixteen columns fill 1E70 to 1E7F. The factor of 25.0 matches EngRpm, but the linked
    ' Parameter is coolantLUT.
    Dim ReinjTemp As New Parameter("1E70", "ReInjection (Coolant Temp)", Parameter.ECUDataType.ECUSingle, New Single() {25.0, 0, 0}, 16, 1, "F0", coolantLUT)
    ' LoadLimit fills 18b0 to 18bf. Its 0.5 factor matches EngLoad, but its linked Parameter is
    ' EngRpm.
    Dim LoadLimit As New Parameter("18b0", "Load Limit (Engine Speed)", Parameter.ECUDataType.ECUSingle, New Single() {0.5, 0, 0}, 16, 1, "F1", EngRpm)

    ' Code66Boost fills 2590 to 2597, and SingleMaxBst fills 2580 to 2587. Both scale through
    ' cnvBoost9798 and link to AirPressLUT.
    Dim Code66Boost As New Parameter("2590", "Code 66 Boost Limit MAP vs. BP", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 8, 1, AirPressLUT)
    ' Sixteen entries fill 19C0 to 19CF, after the 19A0 timer table.
    Dim TwinMaxBst As New Parameter("19C0", "Twin Boost Limit vs. RPM", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 16, 1, EngRpm)
    ' 128/2^14 = 1/128 = 0.0078125, the same factor ITFuelEnrich uses. The eight entries fill 1900
    ' to 1907, right after the dynamics table that ends at 18FF.
    Dim TwinMaxBst2 As New Parameter("1900", "Twin Boost Limit SF vs. BP", Parameter.ECUDataType.ECUSingle, New Single() {128 / 2 ^ 14, 0, 0}, 8, 1, "F3", AirPressLUT)
    Dim SingleMaxBst As New Parameter("2580", "General Boost Limit vs. BP", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 8, 1, AirPressLUT)

    ' Two adjacent singles at 1C94 and 1C95, a throttle threshold and a MAP threshold.
    ' PrimaryBoostLimitCol takes them in that order.
    Dim OverBoostFuelCutTPSThresh As New Parameter("1C94", "Primary OverBoost Fuel Cut Throttle Thresh", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim OverBoostFuelCutMAPThresh As New Parameter("1C95", "Primary OverBoost Fuel Cut MAP Thresh", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 1, 1, Nothing)

    ' The WG and EV duty limits sit at 1859, 182F and 182E. boostMaxMin lists them with MaxEvDuty
    ' and MaxEvDuty2 at 2658 and 2659.
    Dim WGDCMin As New Parameter("1859", "WGDC Lower Limit", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim WGDCMax As New Parameter("182F", "WGDC Upper Limit", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim EVMin As New Parameter("182E", "EVDC Lower Limit", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 1, 1, "F1", Nothing)

    Dim MaxEvDuty As New Parameter("2658", "EVDC Alt Low Lim", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 1, 1, "F1", Nothing)
    Dim MaxEvDuty2 As New Parameter("2659", "EVDC Alt High Lim", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 1, 1, "F1", Nothing)

    ' Each EVDC table has eight entries, starting at 2610, 2620, 2630 and 2640, so each fills half
    ' of its 16-address slot. Unlike the pressure-limit tables, they pass Nothing as the linked
    ' Parameter.
    Dim EVDCB As New Parameter("2610", "Initial 1 EVDC vs BP-MAP", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F1", Nothing)
    Dim EVDCPlus As New Parameter("2620", "Initial EVDC+ vs VS", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F1", Nothing)
    Dim EVDCPlus2 As New Parameter("2630", "Initial EVDC+ vs RPM", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F1", Nothing)
    Dim AltEVDCBTable As New Parameter("2640", "Initial 2 EVDC vs BP-MAP", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F1", Nothing)

    ' Three 16-entry tables fill 25E0 to 260F without gaps, ending where EVDCB begins at 2610.
    ' They are declared in the order Chk2, Chk3, Chk1, not in address order.
    Dim ThrotCheck2 As New Parameter("25F0", "Throttle Chk2 vs. RPM", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 16, 1, "F1", Nothing)
    Dim ThrotCheck3 As New Parameter("2600", "Throttle Chk3 vs. RPM", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 16, 1, "F1", Nothing)
    Dim ThrotCheck1 As New Parameter("25E0", "Throttle Chk1 vs. VSx2", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 16, 1, "F1", Nothing)

    ' Four singles at 1846 to 1849 mix RPM entries (factor 25.0) with MAP entries (cnvBoost9798).
    ' cancelTp at 2654 uses the 100/255 factor but whole-number format.
    ' PrimaryToPreparatoryThresholds takes them in the order Step1Rpm, Step1Map, CancelRpm,
    ' CancelMap, cancelTp.
    Dim Step1Rpm As New Parameter("1847", "Step 1 RPM Thresh", Parameter.ECUDataType.ECUSingle, New Single() {25.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim Step1Map As New Parameter("1849", "Step 1 MAP Thresh", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 1, 1, Nothing)
    Dim CancelRpm As New Parameter("1846", "Cancel RPM Thresh", Parameter.ECUDataType.ECUSingle, New Single() {25.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim CancelMap As New Parameter("1848", "Cancel MAP Thresh", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 1, 1, Nothing)
    Dim cancelTp As New Parameter("2654", "Cancel Throttle Thresh", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 1, 1, "F0", Nothing)

    ' Four consecutive singles at 1854 to 1857, all pressure values. BoostDynCol takes them in
    ' index order.
    Dim Index0Thresh As New Parameter("1854", "Index 0 Thresh", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 1, 1, Nothing)
    Dim Index1Thresh As New Parameter("1855", "Index 1 Thresh", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 1, 1, Nothing)
    Dim Index2Thresh As New Parameter("1856", "Index 2 Thresh", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 1, 1, Nothing)
    Dim Index3Thresh As New Parameter("1857", "Index 3 Thresh", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 1, 1, Nothing)

    ' Eight 8-entry tables, all with factor 100/255 and F2. The four Under Target tables fill 18E0
    ' to 18FF, and the four Over Target tables fill 1730 to 174F.
    Dim DynSFWGUnderHigh As New Parameter("18E0", "Boost Dynamics WG Under Target 1", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F2", Nothing)
    Dim DynSFEVUnderHigh As New Parameter("18E8", "Boost Dynamics EV Under Target 1", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F2", Nothing)
    Dim DynSFWGUnderLow As New Parameter("18F0", "Boost Dynamics WG Under Target 2", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F2", Nothing)
    Dim DynSFEVUnderLow As New Parameter("18F8", "Boost Dynamics EV Under Target 2", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F2", Nothing)
    Dim DynSFWGHighGear As New Parameter("1730", "Boost Dynamics WG Over Target 1", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F2", Nothing)
    Dim DynSFEVHighGear As New Parameter("1738", "Boost Dynamics EV Over Target 1", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F2", Nothing)
    Dim DynSFWGLowGear As New Parameter("1740", "Boost Dynamics WG Over Target 2", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F2", Nothing)
    Dim DynSFEVLowGear As New Parameter("1748", "Boost Dynamics EV Over Target 2", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 255.0, 0, 0}, 8, 1, "F2", Nothing)

    ' 100/2^7 = 0.78125. PrepTwinSF (1890 to 1897) and TwinPrimSF (1898 to 189F) sit side by side,
    ' and both link to AirPressLUT.
    Dim TwinPrimSF As New Parameter("1898", "Twin to Primary SF vs. BP", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 2 ^ 7, 0, 0}, 8, 1, "F2", AirPressLUT)
    ' Sixteen load thresholds fill 1F80 to 1F8F, after WgDuty2 ends at 1F7F.
    Dim TwinPrimLoadThresh As New Parameter("1F80", "Twin to Primary Load Thresh vs. RPM", Parameter.ECUDataType.ECUSingle, New Single() {0.5, 0, 0}, 16, 1, "F1", EngRpm)
    ' This is the only 16×1 table here linked to EngLoad rather than EngRpm. The factor of 0.5
    ' matches EngLoad itself.
    Dim TwinPrimTimerLoad As New Parameter("19A0", "Timer Thresh vs. Load", Parameter.ECUDataType.ECUSingle, New Single() {0.5, 0, 0}, 16, 1, "F1", EngLoad)
    ' Both single RPM thresholds use the 25.0 factor. TwinPrimThresh takes them in this order.
    Dim TwinPrimary1Rpm As New Parameter("258D", "Twin to Primary 1 RPM", Parameter.ECUDataType.ECUSingle, New Single() {25.0, 0, 0}, 1, 1, "F0", Nothing)
    Dim TwinPrimary2Rpm As New Parameter("1867", "Twin to Primary 2 RPM", Parameter.ECUDataType.ECUSingle, New Single() {25.0, 0, 0}, 1, 1, "F0", Nothing)

    Dim PrepTwinSF As New Parameter("1890", "SF vs. BP", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 2 ^ 7, 0, 0}, 8, 1, "F2", AirPressLUT)
    ' Sixteen entries fill 1990 to 199F, directly before TwinPrimTimerLoad at 19A0.
    Dim PrepTwinLoadThresh As New Parameter("1990", "Load Thresh vs. RPM", Parameter.ECUDataType.ECUSingle, New Single() {0.5, 0, 0}, 16, 1, "F1", EngRpm)
    ' Sixteen entries fill 17D0 to 17DF with no linked Parameter, directly after the twin boost
    ' table ends at 17CF.
    Dim PrepTwinTimerRPMRef As New Parameter("17D0", "Rev Scaling for Twin Trans", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 2 ^ 7, 0, 0}, 16, 1, "F2", Nothing)

    ' ItIgnRet fills 13B0 to 13BF, and ITFuelEnrich fills 1670 to 167F. Both link to itAirTemp.
    Dim ItIgnRet As New Parameter("13B0", "Ignition Retard (IAT)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 16, 1, "F0", itAirTemp)
    Dim ITFuelEnrich As New Parameter("1670", "Fuel Enrichment (IAT)", Parameter.ECUDataType.ECUSingle, New Single() {128 / 2 ^ 14, 0, 0}, 16, 1, "F2", itAirTemp)

    ' The table is 16×16, so it covers 256 single addresses from 1120 to 121F. The RPM axis (1100
    ' to 110F) and the load axis (1110 to 111F) sit directly before it. The table itself passes
    ' Nothing as its link, while the two axes pass EngRpm and EngLoad.
    Dim fuel_map As New Parameter("1120", "Fuelling (AFR)", Parameter.ECUDataType.ECUSingle, New Single() {0, 0, 1881.6}, 16, 16, "F1", Nothing)
    Dim fuel_map_rpm As New Parameter("1100", "Engine Speed (RPM)(Fuel)", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 16, 1, "F0", EngRpm)
    Dim fuel_map_load As New Parameter("1110", "Engine Load ()(Fuel)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 16, "F0", EngLoad)

    ' There are 64 two-address cells at 0de0, so the table fills 0de0..0e5f. LearnedFineIgn
    ' starts at 0e60, directly after it. The scale is 100/32768, about 0.00305 per count.
    Dim fuel_trim_map As New Parameter("0de0", "Fuelling Trim (AFR)", Parameter.ECUDataType.ECUDouble, New Single() {100.0 / 32768.0, 0, 0}, 8, 8, "F1", Nothing)
    ' The trim axes fill 1680 to 1687 and 1688 to 168F, directly after ITFuelEnrich ends at 167F.
    ' Their 8 entries match the 8×8 trim table.
    Dim fuel_trim_map_rpm As New Parameter("1680", "Engine Speed (RPM)(Trim)", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 8, 1, "F0", EngRpm)
    Dim fuel_trim_map_load As New Parameter("1688", "Engine Load ()(Trim)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 8, "F0", EngLoad)

    ' base_ignition_map covers 2100 to 21FF, and ign_map covers 2000 to 20FF. Both share one pair
    ' of axes: 14d0 to 14df for RPM and 14e0 to 14ef for load.
    Dim base_ignition_map As New Parameter("2100", "Base Ignition (Degrees)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 16, 16, "F0", Nothing)
    Dim ign_map_rpm As New Parameter("14d0", "Engine Speed (RPM)(Ignition)", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 16, 1, "F0", EngRpm)
    Dim ign_map_load As New Parameter("14e0", "Engine Load ()(Ignition)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 16, "F0", EngLoad)
    Dim ign_map As New Parameter("2000", "Ignition Advance (Degrees)", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 16, 16, "F0", Nothing)
    ' The DualParameter reuses address 2100 from base_ignition_map, takes ign_map as an extra
    ' argument, and gets its own new UnityConversion. It is declared As Parameter so that
    ' ECUTotIgn can hold it.
    Dim ecu_total_ignition As Parameter = New DualParameter("2100", "Total Ignition (Degrees)", Parameter.ECUDataType.ECUSingle, New UnityConversion(), 16, 16, ign_map, Nothing)

    ' The primary targets fill 1940 to 197F, with axes at 1920 to 192F. The twin targets fill 1790
    ' to 17CF, with axes at 1930 to 193F.
    Dim PrimaryBoostGagetargets As New Parameter("1940", "Boost 1 (Bar)", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 8, 8, Nothing)
    Dim PrimaryBoostGagetargets_rpm As New Parameter("1920", "Engine Speed (RPM)(Boost 1)", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 8, 1, "F0", EngRpm)
    ' 0.3922 is 100/255 rounded to four places.
    Dim PrimaryBoostGagetargets_tps As New Parameter("1928", "Throttle (%)(Boost 1)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 1, 8, "F0", ThrotPos)
    Dim BoostGageTwintargets As New Parameter("1790", "Boost 2 (Bar)", Parameter.ECUDataType.ECUSingle, cnvBoost9798, 8, 8, Nothing)
    Dim BoostGageTwintargets_rpm As New Parameter("1930", "Engine Speed (RPM)(Boost 2)", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 8, 1, "F0", EngRpm)
    Dim BoostGageTwintargets_tps As New Parameter("1938", "Throttle (%)(Boost 2)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 1, 8, "F0", ThrotPos)

    ' wgdc
    Dim WgDuty As New Parameter("1F00", "Maximum Boost Duty 1(%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 8, 8, "F1", Nothing)
    ' The two RPM axes fill 18D0 to 18D7 and 18D8 to 18DF, ending where the dynamics tables begin
    ' at 18E0.
    Dim WGRpm As New Parameter("18D0", "Engine Speed (RPM)(Duty 1)", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 8, 1, "F0", EngRpm)
    ' The throttle axes fill 1AB0 to 1AB7 and 1AB8 to 1ABF.
    Dim WGTP As New Parameter("1AB0", "Throttle (%)(Duty 1)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 1, 8, "F0", ThrotPos)

    Dim WgDuty2 As New Parameter("1F40", "Maximum Boost Duty 2(%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 8, 8, "F1", Nothing)
    Dim WGRpm2 As New Parameter("18D8", "Engine Speed (RPM)(Duty 2)", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 8, 1, "F0", EngRpm)
    Dim WGTP2 As New Parameter("1AB8", "Throttle (%)(Duty 2)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 1, 8, "F0", ThrotPos)

    ' ewgdc
    Dim MaxEvDutyVsRpm As New Parameter("1720", "Max EVDC Duty vs. RPM", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 16, 1, "F1", Nothing)
    ' The 100/2^7 factor is shown with F1 here, while the other SF tables use F2.
    Dim MaxEvDutySF As New Parameter("2668", "Max EVDC SF vs. BP", Parameter.ECUDataType.ECUSingle, New Single() {100.0 / 2 ^ 7, 0, 0}, 8, 1, "F1", Nothing)

    ' EVDC
    Dim MinEvDuty As New Parameter("2AD0", "Minimum Boost Duty (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 8, 8, "F1", Nothing)
    Dim EvDutyRpm As New Parameter("2AC0", "Engine Speed (RPM)(Duty)", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 8, 1, "F0", Nothing)
    Dim EvDutyTP As New Parameter("2AC8", "Throttle (%)(Duty)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922, 0, 0}, 1, 8, "F0", Nothing)

    ' This table starts at 0e60, directly after fuel_trim_map. The ECUSignedSingle type is used
    ' only here.
    Dim LearnedFineIgn As New Parameter("0e60", "Learned Fine Ignition displayed in degrees", Parameter.ECUDataType.ECUSignedSingle, New Single() {0.25, 0, 0}, 8, 8, "F2", Nothing)
    ' The knock axes fill 1700 to 1707 and 1708 to 170F, sized to the 8×8 LearnedFineIgn table,
    ' and link to EngRpm and EngLoad.
    Dim KSEngineSpeedAxis As New Parameter("1700", "Knock Engine Speed Axis for Advance in RPM", Parameter.ECUDataType.ECUSingle, New Single() {50.0, 0, 0}, 8, 1, "F0", EngRpm)
    Dim KSEngineLoadAxis As New Parameter("1708", "Knock Engine Load Axis", Parameter.ECUDataType.ECUSingle, New Single() {1.0, 0, 0}, 1, 8, "F0", EngLoad)

#End Region

#Region "Maf Calibration"

    ' UserObject takes a label, a kind and a Boolean. The Boolean is True for only five groups:
    ' iam, CurrentMapCol, fuel_trims, ECUTotIgn and KnockMap.
    Dim mafCalibration As New UserObject("MAF Calibration", UserObject.UserObjectType.TwoDArray, False)
    With mafCalibration
        .Add(MafCurve)
    End With

    ' Holds ignTrimC rather than ignTrim. This is one of the five groups created with True.
    Dim iam As New UserObject("IAM", UserObject.UserObjectType.OneDValue, True)
    With iam
        .Add(ignTrimC)
    End With
    Dim kcp As New UserObject("IAM Control", UserObject.UserObjectType.OneDCollection, False)
    With kcp
        .Add(KnockAfterReset)
        .Add(KnockIAM)
    End With
    Dim vehicleSpeedLimitCol As New UserObject("Vehicle Speed Limit", UserObject.UserObjectType.OneDCollection, False)
    With vehicleSpeedLimitCol
        .Add(SpeedLimit1)
        .Add(SpeedLimit2)
        .Add(SpeedLimit3)
    End With
    Dim rpmSpeedLimitCol As New UserObject("Engine Speed Limit", UserObject.UserObjectType.OneDCollection, False)
    With rpmSpeedLimitCol
        .Add(RpmLimit1)
        .Add(RpmLimit2)
        .Add(RpmLimit3)
        .Add(RpmLimit4)
    End With
    ' Created with True, like iam, while the neighbouring map-switch groups pass False.
    Dim CurrentMapCol As New UserObject("Current Map", UserObject.UserObjectType.OneDValue, True)
    With CurrentMapCol
        .Add(CurrentMap)
    End With
    Dim ResetOnMapSwitchCol As New UserObject("Reset On Map Switch", UserObject.UserObjectType.OneDValue, False)
    With ResetOnMapSwitchCol
        .Add(ResetOnMapSwitch)
    End With
    Dim MapSwitchEnableCol As New UserObject("Map Switch Enable", UserObject.UserObjectType.OneDValue, False)
    With MapSwitchEnableCol
        .Add(MapSwitchEnabled)
    End With
    ' Wraps the MaxBoostParameter. This group is the last child of the Boost tree.
    Dim BoostCeilingCol As New UserObject("Boost Ceiling", UserObject.UserObjectType.OneDValue, False)
    With BoostCeilingCol
        .Add(MaxManBoost)
    End With
    ' Mixes one single (the throttle threshold) with two doubles, added in the order 400a, 4006,
    ' 4008.
    Dim MapSwitchThresTPCol As New UserObject("MAP Switch TP Thresholds", UserObject.UserObjectType.OneDCollection, False)
    With MapSwitchThresTPCol
        .Add(MapSwitchThresTP)
        .Add(MapSwitchThres1)
        .Add(MapSwitchThres2)
    End With
    ' This same instance is added to both BaseCEL and MapSwitching, so it appears under two trees.
    Dim CELFlashLengthCol As New UserObject("Length of CEL pulse Map Switch", UserObject.UserObjectType.OneDValue, False)
    With CELFlashLengthCol
        .Add(MapSwitchCELFlashLength)
    End With
    Dim InjScaleCol As New UserObject("Injector Scale", UserObject.UserObjectType.OneDValue, False)
    With InjScaleCol
        .Add(InjScale)
    End With
    Dim reinjectionGroup As New UserObject("ReInjection", UserObject.UserObjectType.TwoDArray, False)
    With reinjectionGroup
        .Add(ReinjTemp)
    End With
    Dim ClosedLoopFuelDisableCol As New UserObject("Closed Loop Fuel Disable", UserObject.UserObjectType.OneDValue, False)
    With ClosedLoopFuelDisableCol
        .Add(iFuelOff)
    End With
    Dim LoadLimitCol As New UserObject("Load Limit", UserObject.UserObjectType.TwoDArray, False)
    With LoadLimitCol
        .Add(LoadLimit)
    End With
    ' This group appears under both BoostLimits and BaseLimits. Editing its Parameter shows in
    ' both places.
    Dim Code66LimitCol As New UserObject("Code 66 Fuel Cut", UserObject.UserObjectType.TwoDArray, False)
    With Code66LimitCol
        .Add(Code66Boost)
    End With
    Dim TwinBoostLimitRpm As New UserObject("Twin Boost Limit vs. RPM", UserObject.UserObjectType.TwoDArray, False)
    With TwinBoostLimitRpm
        .Add(TwinMaxBst)
    End With
    Dim TwinBoostLimitAF As New UserObject("Twin Boost Limit SF vs. BP", UserObject.UserObjectType.TwoDArray, False)
    With TwinBoostLimitAF
        .Add(TwinMaxBst2)
    End With
    Dim TwinBoostImageBoost As New UserObject("General Boost Limit vs. BP", UserObject.UserObjectType.TwoDArray, False)
    With TwinBoostImageBoost
        .Add(SingleMaxBst)
    End With
    Dim PrimaryBoostLimitCol As New UserObject("Primary Boost Limit", UserObject.UserObjectType.OneDCollection, False)
    With PrimaryBoostLimitCol
        .Add(OverBoostFuelCutTPSThresh)
        .Add(OverBoostFuelCutMAPThresh)
    End With
    ' Five children are added in this order: Code 66, twin limit vs RPM, twin SF vs BP, general
    ' limit, and primary limit thresholds.
    Dim BoostLimits As New TreeObject("Boost Limits")
    With BoostLimits
        .Add(Code66LimitCol)
        .Add(TwinBoostLimitRpm)
        .Add(TwinBoostLimitAF)
        .Add(TwinBoostImageBoost)
        .Add(PrimaryBoostLimitCol)
    End With

    'Boost Dynamics Col   index0 - index3
    Dim BoostDynCol As New UserObject("Boost Dynamic Thresholds", UserObject.UserObjectType.OneDCollection, False)
    With BoostDynCol
        .Add(Index0Thresh)
        .Add(Index1Thresh)
        .Add(Index2Thresh)
        .Add(Index3Thresh)
    End With
    Dim BdUnderTargWg1 As New UserObject("Boost Dynamics WG Under Target 1", UserObject.UserObjectType.TwoDArray, False)
    With BdUnderTargWg1
        .Add(DynSFWGUnderHigh)
    End With
    Dim BdUnderTargWg2 As New UserObject("Boost Dynamics WG Under Target 2", UserObject.UserObjectType.TwoDArray, False)
    With BdUnderTargWg2
        .Add(DynSFWGUnderLow)
    End With
    Dim BdOverTargWg1 As New UserObject("Boost Dynamics WG Over Target 1", UserObject.UserObjectType.TwoDArray, False)
    With BdOverTargWg1
        .Add(DynSFWGHighGear)
    End With
    Dim BdOverTargWg2 As New UserObject("Boost Dynamics WG Over Target 2", UserObject.UserObjectType.TwoDArray, False)
    With BdOverTargWg2
        .Add(DynSFWGLowGear)
    End With
    Dim BdUnderTargEv1 As New UserObject("Boost Dynamics EV Under Target 1", UserObject.UserObjectType.TwoDArray, False)
    With BdUnderTargEv1
        .Add(DynSFEVUnderHigh)
    End With
    Dim BdUnderTargEv2 As New UserObject("Boost Dynamics EV Under Target 2", UserObject.UserObjectType.TwoDArray, False)
    With BdUnderTargEv2
        .Add(DynSFEVUnderLow)
    End With
    Dim BdOverTargEv1 As New UserObject("Boost Dynamics EV Over Target 1", UserObject.UserObjectType.TwoDArray, False)
    With BdOverTargEv1
        .Add(DynSFEVHighGear)
    End With
    Dim BdOverTargEv2 As New UserObject("Boost Dynamics EV Over Target 2", UserObject.UserObjectType.TwoDArray, False)
    With BdOverTargEv2
        .Add(DynSFEVLowGear)
    End With
    Dim BoostDynTree As New TreeObject("Boost Dynamics")
    With BoostDynTree
        .Add(BoostDynCol)
        .Add(BdUnderTargWg1)
        .Add(BdUnderTargWg2)
        .Add(BdOverTargWg1)
        .Add(BdOverTargWg2)
        .Add(BdUnderTargEv1)
        .Add(BdUnderTargEv2)
        .Add(BdOverTargEv1)
        .Add(BdOverTargEv2)
    End With

    'MAP sensor cal coll
    Dim MapCal As New UserObject("MAP Sensor", UserObject.UserObjectType.OneDCollection, False)
    With MapCal
        .Add(MapBoostGrad)
        .Add(MapBoostOff)
        .Add(MapBaroGrad)
        .Add(MapBaroOff)
        .Add(MapBaroSsmGrad)
        .Add(MapBaroSsmOff)
    End With

    ' These four EVDC groups each wrap one 8-entry table and are added to the Boost tree in this
    ' order.
    Dim EVDCBTable As New UserObject("Initial EVDC vs BP-MAP", UserObject.UserObjectType.TwoDArray, False)
    With EVDCBTable
        .Add(EVDCB)
    End With
    Dim EVDCVsTabl As New UserObject("Initial EVDC+ vs VS", UserObject.UserObjectType.TwoDArray, False)
    With EVDCVsTabl
        .Add(EVDCPlus)
    End With
    Dim EVDCVsTaB2 As New UserObject("Initial EVDC+ vs RPM", UserObject.UserObjectType.TwoDArray, False)
    With EVDCVsTaB2
        .Add(EVDCPlus2)
    End With
    Dim AltEvdcVsBPMap As New UserObject("Alt Initial EVDC vs BP-MAP", UserObject.UserObjectType.TwoDArray, False)
    With AltEvdcVsBPMap
        .Add(AltEVDCBTable)
    End With

    'ewgdc
    Dim ewgdcMaxVsRpm As New UserObject("Max EVDC Duty vs. RPM", UserObject.UserObjectType.TwoDArray, False)
    With ewgdcMaxVsRpm
        .Add(MaxEvDutyVsRpm)
    End With
    Dim ewgdcMaxPress As New UserObject("Max EVDC SF vs. BP", UserObject.UserObjectType.TwoDArray, False)
    With ewgdcMaxPress
        .Add(MaxEvDutySF)
    End With
    Dim ThrotCheck2Col As New UserObject("Throttle Check 2 vs. RPM", UserObject.UserObjectType.TwoDArray, False)
    With ThrotCheck2Col
        .Add(ThrotCheck2)
    End With
    Dim ThrotCheck3Col As New UserObject("Throttle Check 3 vs. RPM", UserObject.UserObjectType.TwoDArray, False)
    With ThrotCheck3Col
        .Add(ThrotCheck3)
    End With
    Dim ThrotCheck1Col As New UserObject("Throttle Check 1 vs. VSx2", UserObject.UserObjectType.TwoDArray, False)
    With ThrotCheck1Col
        .Add(ThrotCheck1)
    End With

    ' Five thresholds in one OneDCollection, which is the only child of
    ' PrimaryToPreparatoryTransition.
    Dim PrimaryToPreparatoryThresholds As New UserObject("Primary to Preparatory Thresholds", UserObject.UserObjectType.OneDCollection, False)
    With PrimaryToPreparatoryThresholds
        .Add(Step1Rpm)
        .Add(Step1Map)
        .Add(CancelRpm)
        .Add(CancelMap)
        .Add(cancelTp)
    End With

    Dim PrimaryToPreparatoryTransition As New TreeObject("Primary to Preparatory Transition")
    With PrimaryToPreparatoryTransition
        .Add(PrimaryToPreparatoryThresholds)
    End With


    Dim TwinPrimTransLoadThreshColl As New UserObject("Twin to Primary Load Threshold vs. RPM", UserObject.UserObjectType.TwoDArray, False)
    With TwinPrimTransLoadThreshColl
        .Add(TwinPrimLoadThresh)
    End With
    Dim TwinPrimSFColl As New UserObject("Twin to Primary SF vs. BP", UserObject.UserObjectType.TwoDArray, False)
    With TwinPrimSFColl
        .Add(TwinPrimSF)
    End With
    Dim TwinPrimTimerThresh As New UserObject("Timer Threshold vs. Load", UserObject.UserObjectType.TwoDArray, False)
    With TwinPrimTimerThresh
        .Add(TwinPrimTimerLoad)
    End With
    Dim TwinPrimThresh As New UserObject("Twin To Primary Thresholds", UserObject.UserObjectType.OneDCollection, False)
    With TwinPrimThresh
        .Add(TwinPrimary1Rpm)
        .Add(TwinPrimary2Rpm)
    End With


    Dim PrepTwinSFColl As New UserObject("Preparatory to Twin SF vs. BP", UserObject.UserObjectType.TwoDArray, False)
    With PrepTwinSFColl
        .Add(PrepTwinSF)
    End With
    Dim PrepTwinLoadThreshColl As New UserObject("Preparatory to Twin Load Threshold vs. RPM", UserObject.UserObjectType.TwoDArray, False)
    With PrepTwinLoadThreshColl
        .Add(PrepTwinLoadThresh)
    End With
    Dim PrepTwinRefVsRpmColl As New UserObject("Preparatory to Twin RPM Scaling vs. VSx2", UserObject.UserObjectType.TwoDArray, False)
    With PrepTwinRefVsRpmColl
        .Add(PrepTwinTimerRPMRef)
    End With
    ' Calling Add directly, without a With block, does the same as the With blocks elsewhere.
    Dim PrepTwinScalingColl As New UserObject("Enable Preparatory to Twin RPM Scaling", UserObject.UserObjectType.OneDValue, False)
    PrepTwinScalingColl.Add(EnableTurboTrans)
    ' The children are added as load threshold, SF, RPM scaling, then the enable flag.
    Dim PrepTwinTreeObj As New TreeObject("Preparatory to Twin Transition")
    With PrepTwinTreeObj
        .Add(PrepTwinLoadThreshColl)
        .Add(PrepTwinSFColl)
        .Add(PrepTwinRefVsRpmColl)
        .Add(PrepTwinScalingColl)
    End With
    ' Three children: the load threshold table, the SF table, and the pair of single RPM
    ' thresholds.
    Dim TwinToPrimTransitionTree As New TreeObject("Twin to Primary Transition")
    With TwinToPrimTransitionTree
        .Add(TwinPrimTransLoadThreshColl)
        .Add(TwinPrimSFColl)
        .Add(TwinPrimThresh)
    End With

    ' stand alone
    Dim MafSenScale As New UserObject("MAF Sensor Scale", UserObject.UserObjectType.OneDValue, False)
    With MafSenScale
        .Add(MAF_scale)
    End With
    Dim perMapFuelScaleColl As New UserObject("Per Map Fuel Scale", UserObject.UserObjectType.OneDValue, False)
    perMapFuelScaleColl.Add(PerMapFuelScale)

    Dim MafLessEnable As New UserObject("MAFless Enable", UserObject.UserObjectType.OneDValue, False)
    MafLessEnable.Add(Mafless)
    Dim ignRetCol As New UserObject("Ignition Retard", UserObject.UserObjectType.TwoDArray, False)
    With ignRetCol
        .Add(ItIgnRet)
    End With
    Dim fuelEnCol As New UserObject("Fuel Enrichment", UserObject.UserObjectType.TwoDArray, False)
    With fuelEnCol
        .Add(ITFuelEnrich)
    End With

    Dim ITCol As New UserObject("IAT Sensor Parameters", UserObject.UserObjectType.OneDCollection, False)
    With ITCol
        .Add(IntTempGrad)
        .Add(IntTempOff)
    End With
#End Region

    ' Fuelling and Trims
#Region " Fuelling "

    ' Every ThreeDMap is built in the same order: the table, then an N×1 RPM axis, then a 1×N
    ' second axis. Here the table is 16×16 with 16-entry axes.
    Dim map_Fuel As New UserObject("Fuel Map", UserObject.UserObjectType.ThreeDMap, False)
    With map_Fuel
        .Add(fuel_map)
        .Add(fuel_map_rpm)
        .Add(fuel_map_load)
    End With
    ' An 8×8 table with 8-entry axes, created with True.
    Dim fuel_trims As New UserObject("Fuel Trims", UserObject.UserObjectType.ThreeDMap, True)
    With fuel_trims
        .Add(fuel_trim_map)
        .Add(fuel_trim_map_rpm)
        .Add(fuel_trim_map_load)
    End With

#End Region

#Region "Ign Advance"
    ' ign_map_rpm and ign_map_load are the same instances in all three ignition maps, so changing
    ' either axis changes all three.
    Dim IgnitionBaseMap As New UserObject("Ignition Base Map", UserObject.UserObjectType.ThreeDMap, False)
    With IgnitionBaseMap
        .Add(base_ignition_map)
        .Add(ign_map_rpm)
        .Add(ign_map_load)
    End With
    Dim IgnitionAdvanceMap As New UserObject("Ignition Advance Map", UserObject.UserObjectType.ThreeDMap, False)
    With IgnitionAdvanceMap
        .Add(ign_map)
        .Add(ign_map_rpm)
        .Add(ign_map_load)
    End With
    ' Holds the DualParameter with the shared ignition axes, and is created with True.
    Dim ECUTotIgn As New UserObject("Total Ignition Map", UserObject.UserObjectType.ThreeDMap, True)
    With ECUTotIgn
        .Add(ecu_total_ignition)
        .Add(ign_map_rpm)
        .Add(ign_map_load)
    End With
#End Region

#Region "boost Maps"
    ' Same table, RPM, throttle order as the fuel map, with an 8×8 table and 8-entry axes.
    Dim pbstMap As New UserObject("Primary Boost Target Map", UserObject.UserObjectType.ThreeDMap, False)
    With pbstMap
        .Add(PrimaryBoostGagetargets)
        .Add(PrimaryBoostGagetargets_rpm)
        .Add(PrimaryBoostGagetargets_tps)
    End With
    Dim tbstMap As New UserObject("Twin Boost Target Map", UserObject.UserObjectType.ThreeDMap, False)
    With tbstMap
        .Add(BoostGageTwintargets)
        .Add(BoostGageTwintargets_rpm)
        .Add(BoostGageTwintargets_tps)
    End With
    Dim vltPrimDuty As New UserObject("Primary WG solenoid Duty Map", UserObject.UserObjectType.ThreeDMap, False)
    With vltPrimDuty
        .Add(WgDuty)
        .Add(WGRpm)
        .Add(WGTP)
    End With
    Dim vltTwinDuty As New UserObject("Twin WG solenoid Duty Map", UserObject.UserObjectType.ThreeDMap, False)
    With vltTwinDuty
        .Add(WgDuty2)
        .Add(WGRpm2)
        .Add(WGTP2)
    End With
    ' Five singles in the order 1859, 182F, 182E, 2658, 2659.
    Dim boostMaxMin As New UserObject("WG Solenoid Limits", UserObject.UserObjectType.OneDCollection, False)
    With boostMaxMin
        .Add(WGDCMin)
        .Add(WGDCMax)
        .Add(EVMin)
        .Add(MaxEvDuty)
        .Add(MaxEvDuty2)
    End With
#End Region


#Region "Knock Control Map"
    ' Created with True. The table is signed, unlike every other entry.
    Dim KnockMap As New UserObject("Knock Control Map", UserObject.UserObjectType.ThreeDMap, True)
    With KnockMap
        .Add(LearnedFineIgn)
        .Add(KSEngineSpeedAxis)
        .Add(KSEngineLoadAxis)
    End With
#End Region

#Region "Main Map tree (Fuel and trims?, Boost Targets map, spark map)"
    ' Six children, from the fuel map through to the trims, in this order.
    Dim BaseFuels As New TreeObject("Fuel")
    With BaseFuels
        .Add(map_Fuel)
        .Add(InjScaleCol)
        .Add(perMapFuelScaleColl)
        .Add(reinjectionGroup)
        .Add(ClosedLoopFuelDisableCol)
        .Add(fuel_trims)
    End With
    Dim BaseSparks As New TreeObject("Ignition")
    With BaseSparks
        .Add(IgnitionBaseMap)
        .Add(IgnitionAdvanceMap)
        .Add(ECUTotIgn)
    End With
    ' Twelve children. The four target and duty maps come first, then the limits, EVDC tables and
    ' boost ceiling.
    Dim BaseBoostT As New TreeObject("Boost")
    With BaseBoostT
        .Add(pbstMap)
        .Add(tbstMap)
        .Add(vltPrimDuty)
        .Add(vltTwinDuty)
        .Add(boostMaxMin)
        .Add(ewgdcMaxVsRpm)
        .Add(ewgdcMaxPress)
        .Add(EVDCBTable)
        .Add(EVDCVsTabl)
        .Add(EVDCVsTaB2)
        .Add(AltEvdcVsBPMap)
        .Add(BoostCeilingCol)
    End With

    ' The knock map first, then the IAM value, then the two IAM control settings.
    Dim BaseKnockC As New TreeObject("Knock Control")
    With BaseKnockC
        .Add(KnockMap)
        .Add(iam)
        .Add(kcp)
    End With
    Dim BaseSensors As New TreeObject("Sensors")
    With BaseSensors
        .Add(MapCal)
        .Add(MafSenScale)
        .Add(mafCalibration)
    End With
    ' Reuses Code66LimitCol, which is also under BoostLimits.
    Dim BaseLimits As New TreeObject("Limits")
    With BaseLimits
        .Add(rpmSpeedLimitCol)
        .Add(vehicleSpeedLimitCol)
        .Add(LoadLimitCol)
        .Add(Code66LimitCol)
    End With
    ' The MAFless enable flag first, then the IAT sensor pair and the two IAT-linked tables.
    Dim BaseMafless As New TreeObject("Mafless Only")
    With BaseMafless
        .Add(MafLessEnable)
        .Add(ITCol)
        .Add(ignRetCol)
        .Add(fuelEnCol)
    End With

    Dim BaseCEL As New TreeObject("CEL")
    BaseCEL.Add(CELFlashLengthCol)
    ' The result of CreateSSMUserObject(False) becomes the second child of BaseCEL, after
    ' CELFlashLengthCol.
    Dim ssmCreator As New CreateSSMUserObject9798()
    BaseCEL.Add(ssmCreator.CreateSSMUserObject(False))

    ' CELFlashLengthCol is added here as well as under BaseCEL.
    Dim MapSwitching As New TreeObject("Map Switching")
    With MapSwitching
        .Add(CurrentMapCol)
        .Add(MapSwitchEnableCol)
        .Add(ResetOnMapSwitchCol)
        .Add(CELFlashLengthCol)
        .Add(MapSwitchThresTPCol)
    End With

    ' There are 128 ECUDouble entries at 4080. It is the only LogParam here that holds a table
    ' rather than a single channel.
    Dim SSMLogTable As New Parameter("4080", "SSM Log Table", Parameter.ECUDataType.ECUDouble, New Single() {1.0, 0, 0}, 128, 1, "F0", Nothing)
    ' A 128×1 double table wrapped as LogParam. It is added to the Data Logger tree last.
    Dim tableLoggerObject As New UserObject("Table Logger", UserObject.UserObjectType.LogParam, False)
    tableLoggerObject.Add(SSMLogTable)

    ' Each LogParam UserObject wraps exactly one Parameter. The logger tree carries the
    ' UserObject's label, while the Parameter keeps its own.
    Dim logInjOpenTime As New UserObject("Injector Opening Time (ms)", UserObject.UserObjectType.LogParam, False)
    logInjOpenTime.Add(InjOpenTime)
    Dim logInjOpenLag As New UserObject("Injector Opening Lag (ms)", UserObject.UserObjectType.LogParam, False)
    logInjOpenLag.Add(InjOpenLag)
    Dim logEngLoad As New UserObject("Engine Load", UserObject.UserObjectType.LogParam, False)
    logEngLoad.Add(EngLoad)
    Dim logInj1OpenTime As New UserObject("Injector 1 Opening Time (ms)", UserObject.UserObjectType.LogParam, False)
    logInj1OpenTime.Add(Inj1OpenTime)
    Dim logMafSignal As New UserObject("MAF Signal", UserObject.UserObjectType.LogParam, False)
    logMafSignal.Add(MafV)
    Dim logMafMeasure As New UserObject("MAF Measure", UserObject.UserObjectType.LogParam, False)
    logMafMeasure.Add(Maf)
    Dim logThrottleRate As New UserObject("Throttle Rate", UserObject.UserObjectType.LogParam, False)
    logThrottleRate.Add(ThrRa)
    Dim logCurrentAfr As New UserObject("Current AFR", UserObject.UserObjectType.LogParam, False)
    logCurrentAfr.Add(MapFuel)
    ' Chr maps values from 128 to 255 through the current ANSI code page. On Western code pages,
    ' Chr(176) gives the degree sign used in these labels.
    Dim logTempCorr As New UserObject("Temp Correction (" + Chr(176) + "C)", UserObject.UserObjectType.LogParam, False)
    logTempCorr.Add(FuelCorrClntEnr)
    Dim logLambda As New UserObject("Lambda Signal", UserObject.UserObjectType.LogParam, False)
    logLambda.Add(Lambda)
    Dim logAvgFuelCorr As New UserObject("Avg CL Fuel Correction", UserObject.UserObjectType.LogParam, False)
    logAvgFuelCorr.Add(aveFuelCorr)
    Dim logFineFuelCorr As New UserObject("Fine Fuel Correction", UserObject.UserObjectType.LogParam, False)
    logFineFuelCorr.Add(fnFuelCorr)
    Dim logWastegateDuty As New UserObject("Wastegate Duty (%)", UserObject.UserObjectType.LogParam, False)
    logWastegateDuty.Add(WG)
    Dim logFineIgnCorr As New UserObject("Fine Ign Correction(" + Chr(176) + ")", UserObject.UserObjectType.LogParam, False)
    logFineIgnCorr.Add(fineIgnCorr)
    Dim logThrottlePos As New UserObject("Throttle Position (%)", UserObject.UserObjectType.LogParam, False)
    logThrottlePos.Add(ThrotPos)
    Dim logVehicleSpeed As New UserObject("Vehicle Speed (mph)", UserObject.UserObjectType.LogParam, False)
    logVehicleSpeed.Add(VehicleSpeed)
    Dim logCoolantTemp As New UserObject("Coolant Temp (" + Chr(176) + "C)", UserObject.UserObjectType.LogParam, False)
    logCoolantTemp.Add(coolantTemp)
    Dim logCoolantLut As New UserObject("Coolant Temp (LUT)", UserObject.UserObjectType.LogParam, False)
    logCoolantLut.Add(coolantLUT)
    Dim logEngSpeed As New UserObject("Engine Speed (rpm)", UserObject.UserObjectType.LogParam, False)
    logEngSpeed.Add(EngRpm)
    Dim logMaxLambda As New UserObject("Max Lambda", UserObject.UserObjectType.LogParam, False)
    logMaxLambda.Add(LambdaMax)
    Dim logMinLambda As New UserObject("Min Lambda", UserObject.UserObjectType.LogParam, False)
    logMinLambda.Add(LambdaMin)
    Dim logCoarseFuel As New UserObject("Coarse Fuel", UserObject.UserObjectType.LogParam, False)
    logCoarseFuel.Add(crsFuelCorr)
    Dim logBaro As New UserObject("Barometric Pressure (Bar)", UserObject.UserObjectType.LogParam, False)
    logBaro.Add(AirPressure)
    Dim logBaroLut As New UserObject("Barometric Pressure (LUT)", UserObject.UserObjectType.LogParam, False)
    logBaroLut.Add(AirPressLUT)
    Dim logManifoldPressure As New UserObject("Manifold Pressure (Bar)", UserObject.UserObjectType.LogParam, False)
    logManifoldPressure.Add(ManifoldAirPressure)
    Dim logIamSearchStep As New UserObject("IAM Search Step", UserObject.UserObjectType.LogParam, False)
    logIamSearchStep.Add(IAM_SrchStep)
    Dim logIam As New UserObject("IAM", UserObject.UserObjectType.LogParam, False)
    logIam.Add(ignTrim)
    Dim logIntakeAirTemp As New UserObject("Intake Air Temperature (" + Chr(176) + "C)", UserObject.UserObjectType.LogParam, False)
    logIntakeAirTemp.Add(itAirTemp)
    Dim logTrueIgnition As New UserObject("True Ignition (" + Chr(176) + ")", UserObject.UserObjectType.LogParam, False)
    logTrueIgnition.Add(IgnAdv)
    Dim logBoostDiff As New UserObject("Boost Diff", UserObject.UserObjectType.LogParam, False)
    logBoostDiff.Add(BDiff)
    Dim logExValveDuty As New UserObject("Ex Valve Duty", UserObject.UserObjectType.LogParam, False)
    logExValveDuty.Add(EV_Duty)
    Dim logKnockCount As New UserObject("Cyclical Knock Count", UserObject.UserObjectType.LogParam, False)
    logKnockCount.Add(CyclKCount)
    Dim logErr092B As New UserObject("Err 092B", UserObject.UserObjectType.LogParam, False)
    logErr092B.Add(Err_092B)
    Dim logErr092C As New UserObject("Err 092C", UserObject.UserObjectType.LogParam, False)
    logErr092C.Add(Err_092C)
    Dim logVodTableLkup As New UserObject("VOD Table Lkup", UserObject.UserObjectType.LogParam, False)
    logVodTableLkup.Add(VodTableLkup)
    Dim logVodScaledRpm As New UserObject("VOD Scaled RPM", UserObject.UserObjectType.LogParam, False)
    logVodScaledRpm.Add(VodTableRpm)

    ' Thirty-two LogParam entries are added here in display order.
    Dim DataLogger As New TreeObject("Data Logger")
    With DataLogger
        .Add(logEngSpeed)
        .Add(logEngLoad)
        .Add(logThrottlePos)
        .Add(logManifoldPressure)
        .Add(logWastegateDuty)
        .Add(logTrueIgnition)
        .Add(logInjOpenTime)
        .Add(logInjOpenLag)
        .Add(logMafSignal)
        .Add(logThrottleRate)
        .Add(logCurrentAfr)
        .Add(logTempCorr)
        .Add(logLambda)
        .Add(logAvgFuelCorr)
        .Add(logFineFuelCorr)
        .Add(logFineIgnCorr)
        .Add(logVehicleSpeed)
        .Add(logCoolantTemp)
        .Add(logCoolantLut)
        .Add(logMaxLambda)
        .Add(logMinLambda)
        .Add(logCoarseFuel)
        .Add(logBaro)
        .Add(logBaroLut)
        .Add(logIntakeAirTemp)
        .Add(logIamSearchStep)
        .Add(logIam)
        .Add(logBoostDiff)
        .Add(logExValveDuty)
        .Add(logKnockCount)
        .Add(logVodTableLkup)
        .Add(logVodScaledRpm)
    End With
    ' Added after the With block, so the table logger is always the final child.
    DataLogger.Add(tableLoggerObject)
    ' This is the same instance that becomes the last item of mapCollection. The call happens
    ' before the collection is filled.
    ECUHardware.DataLog.LogStore.UISetLogParameterMap(DataLogger)

    ' Fourteen trees, from BaseFuels at index 1 to DataLogger at index 14.
    With mapCollection
        .Add(BaseFuels)
        .Add(BaseSparks)
        .Add(BaseBoostT)
        .Add(PrimaryToPreparatoryTransition)
        .Add(PrepTwinTreeObj)
        .Add(TwinToPrimTransitionTree)
        .Add(BoostLimits)
        .Add(BaseKnockC)
        .Add(BaseSensors)
        .Add(BaseMafless)
        .Add(BaseLimits)
        .Add(MapSwitching)
        .Add(BaseCEL)
        .Add(DataLogger)
    End With
    Return mapCollection

#End Region

End Function
End Class
