Option Strict Off
Option Explicit On

''' <summary>
''' Holds the full table, setting and logger catalogue for this ECU. All of it is built inside Create_Subaru978_Definition.
''' </summary>
Public Class Subaru978

    ''' <summary>
    ''' Builds every menu group for this ECU and returns them in a Collection in display order. It
    ''' also hands the Data Logger group to ECUHardware.DataLog.LogStore as a side effect, so each
    ''' call registers that map again. Motorsport Parameters and UserObjects are always constructed.
    ''' Only their placement in the trees depends on ECUHardware.MotorSport.
    ''' </summary>
    Function Create_Subaru978_Definition() As Object

        ' Starts empty and is filled only in the last With block, after every group is complete.
        ' The Add order there is therefore the only thing that sets the top-level order the caller
        ' receives. Each group is added once, so dropping a group from that block removes it from
        ' the menu even though all its objects are still built.
        Dim coll As New Collection
        ' This single UnityConversion instance is passed to every Parameter below that takes
        ' converter.
        Dim converter As New UnityConversion
        ' This one instance is shared by manifold pressure, the boost target and boost limit
        ' tables, and the launch control boost entries. The boost error thresholds use the
        ' separate instance built with 0 on the next line.
        Dim boostConversion As New BoostConversion(-1)
        Dim boostErrorTHR As New BoostConversion(0)

        ' ###########################################################################
        ' 
        ' Live data parameters
        ' 
        ' ###########################################################################

        Dim InjOpenTime As New Parameter("0f02", "Inj Open Time (ms)", Parameter.ECUDataType.ECUSingle, New Single() {0.256F, 0, 0}, 1, 1, "F0", Nothing)
        ' Shares the 0.256 step with Inj Open Time and Inj 1 Open Time. Raw 100 gives 25.6 and raw
        ' 255 gives 65.28. The F0 format shows these as 26 and 65, so the display is coarser than
        ' the step.
        Dim InjOpenLag As New Parameter("0f03", "Inj Opening Lag (ms)", Parameter.ECUDataType.ECUSingle, New Single() {0.256F, 0, 0}, 1, 1, "F0", Nothing)
        ' Live load steps by 0.5, while the fuel, ignition, trim and knock load axes step by 1 per
        ' raw count.
        Dim EngineLoad As New Parameter("0f05", "Engine Load", Parameter.ECUDataType.ECUSingle, New Single() {0.5F, 0, 0}, 1, 1, "F1", Nothing)
        ' Uses the same 0.256 step as the two injector channels above, so one raw count converts
        ' to the same reading on any of them. Changing the step on one without the others would
        ' make them disagree.
        Dim Inj1OpenTime As New Parameter("0f06", "Inj 1 Open Time (ms)", Parameter.ECUDataType.ECUSingle, New Single() {0.256F, 0, 0}, 1, 1, "F0", Nothing)
        ' 0.01953125 is 5/256, so one byte spans 0 to about 4.98 V. MAFMeasure, WideLambda,
        ' MaxLambda and MinLambda use the same step.
        Dim MAFSig As New Parameter("0f07", "MAF Signal (V)", Parameter.ECUDataType.ECUSingle, New Single() {0.01953125F, 0, 0}, 1, 1, "F2", Nothing)
        Dim MAFMeasure As New Parameter("0f08", "MAF Signal in g/sec", Parameter.ECUDataType.ECUSingle, New Single() {0.01953125F, 0, 0}, 1, 1, "F0", Nothing)
        ' Passing the shared converter instead of a scale array selects the constructor form with
        ' no format string. The last argument is still the axis channel, here Nothing. The other
        ' converter-based channels below use the same seven-argument form.
        Dim TPSR As New Parameter("0f09", "Throttle Rate (0 to 6)", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' Carries the same scale array as the Fuelling map at 1120, with only the third element
        ' set. A logged request and a map cell holding the same raw byte therefore convert to the
        ' same figure, so keep the two arrays identical if either changes.
        Dim RequestedAFR As New Parameter("0f0A", "Map Requested AFR", Parameter.ECUDataType.ECUSingle, New Single() {0, 0, 1881.6F}, 1, 1, "F1", Nothing)
        Dim CoolantAFREnrichment As New Parameter("0f0B", "Coolant Fuel Enrichment", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim WideLambda As New Parameter("0f10", "Lambda Signal (V)", Parameter.ECUDataType.ECUSingle, New Single() {0.01953125F, 0, 0}, 1, 1, "F2", Nothing)
        Dim FuellingTrimAverage As New Parameter("0f11", "Average Lambda Fuel Corr.", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim FineFuelTrim As New Parameter("0f12", "Fine Learned Fuel Corr.", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim ISUValveDuty As New Parameter("0f14", "ISU Valve Duty (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.390625F, 0, 0}, 1, 1, "F1", Nothing)
        ' Uses the live 100/256 step, while the minimum and maximum boost duty maps use 0.3922.
        ' Raw 128 therefore logs here as 50.0 but reads 50.2 in either duty map. Comparing a
        ' logged duty with a map cell needs the raw byte, not the shown value.
        Dim WastegateDuty As New Parameter("0f1E", "Wastegate Duty Cycle (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.390625F, 0, 0}, 1, 1, "F1", Nothing)
        Dim IgnitionAdvanceLog As New Parameter("0f23", "Ignition advance (deg)", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim FineIgnTrim As New Parameter("0f28", "Fine Learned Ign Corr.", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' 0.390625 is 100/256, so raw 255 reads 99.6. The boost, duty and ALS throttle axes use
        ' 0.3922 (about 100/255), where 255 reads 100.0. The live channel and the axes therefore
        ' show the same raw byte slightly differently.
        Dim TPS As New Parameter("0f29", "Throttle Position (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.390625F, 0, 0}, 1, 1, "F1", Nothing)
        ' Besides being logged, this channel is the axis source passed by the Ignition Retard
        ' table at 13B0 and the Fuel Enrichment table at 1670. A change to its LinearConversion
        ' changes how all three show their index values.
        Dim IAT As New Parameter("0F30", "Intake Air Temperature", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.5, -28, 0, "F1"), 1, 1, Nothing)
        ' Writes the unity step as an array with F0, so a raw count shows unchanged as a whole
        ' number. The per-cylinder counters at 0f24 to 0f27 pass the shared converter instead and
        ' take the other constructor form.
        Dim KnockCount As New Parameter("0F31", "Knock Event Counter", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        Dim BatteryVoltage As New Parameter("0F35", "Battery Voltage (V)", Parameter.ECUDataType.ECUSingle, New Single() {0.08F, 0, 0}, 1, 1, "F1", Nothing)
        ' Steps by 2 per raw count: raw 50 reads 100 and the top single-byte value, 255, reads
        ' 510. The channel can therefore only show even values.
        Dim VehicleSpeed As New Parameter("0f36", "Vehicle Speed (km/h)", Parameter.ECUDataType.ECUSingle, New Single() {2, 0, 0}, 1, 1, "F0", Nothing)
        ' The EngSpeed50 label and the table speed axes use a 50 RPM step, while EngSpeed at 0f38
        ' uses 25. Most axes still pass EngSpeed as their last argument, so 4000 RPM is raw 80 on
        ' an axis and raw 160 on EngSpeed.
        Dim EngSpeed50 As New Parameter("066c", "Engine Speed (50 RPM Step)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 1, 1, "F0", Nothing)
        ' With factor 1 and offset -50, raw 0 reads -50.0 and raw 140 reads 90.0. The tables do
        ' not use this channel; they use CoolantTemp, whose LinearConversion passes 0.625 and -40
        ' instead.
        Dim ECT As New Parameter("0f37", "Coolant Temperature (deg C)", Parameter.ECUDataType.ECUSingle, New Single() {1, -50, 0}, 1, 1, "F1", Nothing)
        ' Tables indexed on coolant (idle target, re-injection) pass this 0691 channel, not ECT at
        ' 0f37. The two channels have different scales.
        Dim CoolantTemp As New Parameter("0691", "Coolant Temperature for Tables (deg C)", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.625, -40, 0, "F0"), 1, 1, Nothing)
        ' LoadLimit and MAF/MAP Blending also pass this channel directly as the index of their
        ' 16-cell tables, and so does the ALS speed axis. Changing its step therefore changes how
        ' every one of them shows the live position.
        Dim EngSpeed As New Parameter("0f38", "Engine Speed (RPM)", Parameter.ECUDataType.ECUSingle, New Single() {25, 0, 0}, 1, 1, "F0", Nothing)
        Dim MaxLambda As New Parameter("0f3A", "Max Lambda (V)", Parameter.ECUDataType.ECUSingle, New Single() {0.01953125F, 0, 0}, 1, 1, "F2", Nothing)
        Dim MinLambda As New Parameter("0f3B", "Min Lambda in (V)", Parameter.ECUDataType.ECUSingle, New Single() {0.01953125F, 0, 0}, 1, 1, "F2", Nothing)
        ' 0.78125 is 200/256 and the offset is -100. Raw 0 reads -100.0, raw 128 reads 0.0 and raw
        ' 255 reads 99.2. One byte covers -100 to just under +100 in steps of about 0.78.
        Dim CoarseFuelTrim As New Parameter("0f3E", "Coarse Fuel Correction (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.78125F, -100, 0}, 1, 1, "F1", Nothing)
        ' Steps by 8 per raw count, so raw 95 reads 760.00 under F2. The two decimals are always
        ' zero because every reading is a whole multiple of 8. No table is indexed on this
        ' channel; Boost Limit uses Pamb below.
        Dim BaroPress As New Parameter("0f40", "Barometric Pressure (mmHg)", Parameter.ECUDataType.ECUSingle, New Single() {8, 0, 0}, 1, 1, "F2", Nothing)
        ' This is the channel the Boost Limit table at 2B60 passes as its index, and it is also
        ' logged as Barometric Pressure (LUT). Its LinearConversion carries 0.002 and 0.532 with
        ' three decimals, so it is scaled differently from BaroPress at 0f40.
        Dim Pamb As New Parameter("0877", "Barometric Pressure for Tables (bar)", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.002, 0.532, 0, "F3"), 1, 1, Nothing)
        ' Reads through the shared boostConversion, the same instance the boost target and boost
        ' limit tables use. It is logged and is also the index of the ALS Ignition Retard table,
        ' so both show pressure on one scale.
        Dim ManifoldPress As New Parameter("08ac", "Manifold Pressure in Bar", Parameter.ECUDataType.ECUSingle, boostConversion, 1, 1, Nothing)
        Dim IAMsearchstep As New Parameter("0d82", "IAM Search Current Step", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim IgnAdvMultiplier As New Parameter("0d83", "Ignition Advance Multiplier", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim TrueIgnition As New Parameter("064d", "True Ignition", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)

        ' ###########################################################################
        ' 
        ' Calibration parameters
        ' 
        ' ###########################################################################

        Dim SWMinor As New Parameter("4001", "SW Minor", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        ' The offset of 1 shifts the display: raw 0 reads 1 and raw 1 reads 2, so maps are
        ' numbered from 1. Its UserObject and IAM's are the only two one-value entries built with
        ' True as the third argument.
        Dim CurrentMap As New Parameter("4002", "Current Map", Parameter.ECUDataType.ECUSingle, New Single() {1, 1, 0}, 1, 1, "F0", Nothing)
        Dim ResetOnMapSwitch As New Parameter("4003", "Reset On Map Switch", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' The Map Switching group lists Current Map, then this enable flag, then Reset On Map
        ' Switch. The display order is therefore 4002, 4004, 4003 rather than address order.
        Dim MapSwitchEnable As New Parameter("4004", "Map Switch Enable", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' MaxBoostParameter is held in a variable typed as Parameter. Its constructor gets only an
        ' address, a data type and a LinearConversion, with no display name, dimensions or format
        ' string. It is wrapped in the Boost Ceiling UserObject, the last entry in the Boost
        ' group.
        Dim BoostCeilingParam As Parameter = New MaxBoostParameter("4005", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.0425, -1, 0, "F2"))
        ' ECUDouble addresses in this file step by 2 (4006 and 4008, 401c to 4026, 2BA4 to 2BAA,
        ' 1502 and 1504), while ECUSingle addresses step by 1. A new entry at 4007, for example,
        ' would fall inside IgnOnTP1's second byte.
        Dim IgnOnTP1 As New Parameter("4006", "Ign On Throttle Position 1", Parameter.ECUDataType.ECUDouble, New Single() {0.0009775171F, 0, 0}, 1, 1, "F1", Nothing)
        Dim IgnOnTP2 As New Parameter("4008", "Ign On Throttle Position 2", Parameter.ECUDataType.ECUDouble, New Single() {0.0009775171F, 0, 0}, 1, 1, "F1", Nothing)
        ' 0.003921569 is 1/255 here, while the two ECUDouble throttle positions above use 1/1023.
        ' Raw 255 and raw 1023 respectively both read 1.0.
        Dim IgnOffTP As New Parameter("400a", "Ign Off Throttle Position", Parameter.ECUDataType.ECUSingle, New Single() {0.003921569F, 0, 0}, 1, 1, "F2", Nothing)
        ' 0.0019607844 is 0.5/255, so raw 255 reads 0.5.
        Dim CELFlashLength As New Parameter("400b", "CEL Flash Length on Map Switch", Parameter.ECUDataType.ECUSingle, New Single() {0.0019607844F, 0, 0}, 1, 1, "F1", Nothing)
        ' With step 1/32768 over two bytes, raw 32768 reads 1.00. The largest raw value, 65535,
        ' reads 1.99997 and shows as 2.00 with F2. This ECUDouble fills 400c and 400d, which is
        ' why the MAFless selector sits at 400E.
        Dim InjectorScaleParam As New Parameter("400c", "Injector Scale", Parameter.ECUDataType.ECUDouble, New Single() {3.0517578E-05F, 0, 0}, 1, 1, "F2", Nothing)

        ' Unlike the other entries, this address is given as the integer &H400E rather than a hex
        ' string. It is the byte right after InjectorScaleParam's two bytes at 0x400C. The
        ' selections store 0 for MAF-based load and 1 for MAP-based load.
        Dim MaflessSelect As New ByteSelectParameter(&H400E, "MAFless Enable")
        MaflessSelect.AddByteSelection("MAF Based Load", 0)
        MaflessSelect.AddByteSelection("MAFless (MAP Based Load)", 1)

        ' The IAT gradient and offset are two-byte values at 4018 and 401a, just below the six MAP
        ' sensor values that start at 401c. All of them carry unity steps, so the raw numbers show
        ' as stored. These two are grouped under Mafless Only, not under Sensors with the MAP
        ' values.
        Dim IATGradient As New Parameter("4018", "IAT Sensor Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        Dim IATOffset As New Parameter("401a", "IAT Sensor Offset", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        ' The six MAP sensor values fill 401c to 4027 as gradient and offset pairs. The MAP Sensor
        ' UserObject adds them in this same address order, and that one object is shared by the
        ' Boost and Sensors groups.
        Dim MAPBoostGradient As New Parameter("401c", "MAP Sensor Boost Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1", Nothing)
        Dim MAPBoostOffset As New Parameter("401e", "MAP Sensor Boost Offset", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1", Nothing)
        Dim MAPBaroGradient As New Parameter("4020", "MAP Sensor Baro Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1", Nothing)
        Dim MAPBaroOffset As New Parameter("4022", "MAP Sensor Baro Offset", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1", Nothing)
        Dim MAPBaroSSMGradient As New Parameter("4024", "MAP Sensor Baro SSM Gradient", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1", Nothing)
        Dim MAPBaroSSMOffset As New Parameter("4026", "MAP Sensor Baro SSM Offset", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F1", Nothing)
        Dim CLFuellingDisable As New Parameter("1039", "CL Fuelling Disable", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' IAM Control adds IAM After Reset at 1D97 before IAM Ign Adv Thresh at 1D7E, so its
        ' display order runs against address order.
        Dim IAMAfterReset As New Parameter("1D97", "IAM After Reset", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim IAMIgnAdvThresh As New Parameter("1D7E", "IAM Ign Adv Thresh", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' This uses address 0d83, the same as the IgnAdvMultiplier log channel. This separate
        ' Parameter is the one placed in the IAM menu entry, while IgnAdvMultiplier feeds the IAM
        ' log entry.
        Dim IAMMultiplier As New Parameter("0d83", "Ignition Advance Multiplier", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' A two-byte value at 100a read through the shared converter. It is listed under Sensors
        ' as MAF Sensor Scale, separate from the 64-cell MAF curve that starts at 1080.
        Dim MAFScale As New Parameter("100a", "MAF Scale", Parameter.ECUDataType.ECUDouble, converter, 1, 1, Nothing)
        ' Same 1/32768 step as InjectorScaleParam, but formatted F3: raw 16384 reads 0.500 and raw
        ' 32768 reads 1.000.
        Dim PerMapFuelScaleParam As New Parameter("102a", "Per Map Fuel Scale", Parameter.ECUDataType.ECUDouble, New Single() {3.0517578E-05F, 0, 0}, 1, 1, "F3", Nothing)
        ' The per-cylinder settings collection holds this flag at 1048 and six thresholds from
        ' 2b93 to 2b98, added in address order.
        Dim PerCylIgnFlag As New Parameter("1048", "Per Cyl Ign Flag", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' Its LinearConversion passes 0.39215687 first, the 100/255 factor that the motorsport
        ' percent settings carry in their arrays, and formats with one decimal. The up and down
        ' thresholds are adjacent bytes.
        Dim ThrottleThreshU As New Parameter("2b93", "Throttle Thresh U", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.39215687, 0, 0, "F1"), 1, 1, Nothing)
        Dim ThrottleThreshD As New Parameter("2b94", "Throttle Thresh D", Parameter.ECUDataType.ECUSingle, New LinearConversion(0.39215687, 0, 0, "F1"), 1, 1, Nothing)
        ' The four engine speed thresholds pass 25 first, the same step EngSpeed carries in its
        ' scale array, and are formatted as whole numbers. They fill 2b95 to 2b98 as two up and
        ' down pairs.
        Dim LowThrottleSpd1U As New Parameter("2b95", "Low Throttle Engine Spd Thresh 1U", Parameter.ECUDataType.ECUSingle, New LinearConversion(25, 0, 0, "F0"), 1, 1, Nothing)
        Dim LowThrottleSpd1D As New Parameter("2b96", "Low Throttle Engine Spd Thresh 1D", Parameter.ECUDataType.ECUSingle, New LinearConversion(25, 0, 0, "F0"), 1, 1, Nothing)
        Dim LowThrottleSpd2U As New Parameter("2b97", "Low Throttle Engine Spd Thresh 2U", Parameter.ECUDataType.ECUSingle, New LinearConversion(25, 0, 0, "F0"), 1, 1, Nothing)
        Dim LowThrottleSpd2D As New Parameter("2b98", "Low Throttle Engine Spd Thresh 2D", Parameter.ECUDataType.ECUSingle, New LinearConversion(25, 0, 0, "F0"), 1, 1, Nothing)
        ' Each table holds four signed cells. The four tables are contiguous at 2AA0, 2AA4, 2AA8
        ' and 2AAC, declared here from the highest address down.
        Dim PerCylTrimOpenThrottle As New Parameter("2AAC", "Per Cyl Ignition Trim Open Throttle", Parameter.ECUDataType.ECUSignedSingle, converter, 4, 1, Nothing)
        ' ECUSignedSingle appears only on these four trim tables and on the Knock map. Every other
        ' single-byte entry in this file uses ECUSingle.
        Dim PerCylTrimHighRevs As New Parameter("2AA8", "Per Cyl Ignition Trim LowT High Revs", Parameter.ECUDataType.ECUSignedSingle, converter, 4, 1, Nothing)
        Dim PerCylTrimMidRevs As New Parameter("2AA4", "Per Cyl Ignition Trim LowT Mid Revs", Parameter.ECUDataType.ECUSignedSingle, converter, 4, 1, Nothing)
        Dim PerCylTrimLowRevs As New Parameter("2AA0", "Per Cyl Ignition Trim LowT Low Revs", Parameter.ECUDataType.ECUSignedSingle, converter, 4, 1, Nothing)
        ' RPMLimit1 sits at 2BAE while limits 2 to 5 run from 2BA4 to 2BAA, so the numbering does
        ' not follow address order. Like RequestedAFR and Fuelling, these set only the third
        ' element of the scale array.
        Dim RPMLimit1 As New Parameter("2BAE", "RPM Limit 1", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 1.2E+08F}, 1, 1, "F0", Nothing)
        Dim RPMLimit2 As New Parameter("2BA4", "RPM Limit 2", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 1.2E+08F}, 1, 1, "F0", Nothing)
        Dim RPMLimit3 As New Parameter("2BA6", "RPM Limit 3", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 1.2E+08F}, 1, 1, "F0", Nothing)
        Dim RPMLimit4 As New Parameter("2BA8", "RPM Limit 4", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 1.2E+08F}, 1, 1, "F0", Nothing)
        Dim RPMLimit5 As New Parameter("2BAA", "RPM Limit 5", Parameter.ECUDataType.ECUDouble, New Single() {0, 0, 1.2E+08F}, 1, 1, "F0", Nothing)
        ' Step 1.243 per count with F0: raw 100 reads 124.3 and shows as 124. The three limits are
        ' consecutive bytes 16c7 to 16c9 and are added to Vehicle Speed Limit in that order.
        Dim SpeedLimit1 As New Parameter("16c7", "Speed Limit 1", Parameter.ECUDataType.ECUSingle, New Single() {1.243F, 0, 0}, 1, 1, "F0", Nothing)
        Dim SpeedLimit2 As New Parameter("16c8", "Speed Limit 2", Parameter.ECUDataType.ECUSingle, New Single() {1.243F, 0, 0}, 1, 1, "F0", Nothing)
        Dim SpeedLimit3 As New Parameter("16c9", "Speed Limit 3", Parameter.ECUDataType.ECUSingle, New Single() {1.243F, 0, 0}, 1, 1, "F0", Nothing)
        ' All four thresholds pass the same boostErrorTHR instance and sit at consecutive bytes
        ' 1854 to 1857. Boost Error Thresholds adds them in that order and is the first entry in
        ' Turbo Dynamics.
        Dim BoostErrorThr1 As New Parameter("1854", "Boost Error Threshold 1", Parameter.ECUDataType.ECUSingle, boostErrorTHR, 1, 1, Nothing)
        Dim BoostErrorThr2 As New Parameter("1855", "Boost Error Threshold 2", Parameter.ECUDataType.ECUSingle, boostErrorTHR, 1, 1, Nothing)
        Dim BoostErrorThr3 As New Parameter("1856", "Boost Error Threshold 3", Parameter.ECUDataType.ECUSingle, boostErrorTHR, 1, 1, Nothing)
        Dim BoostErrorThr4 As New Parameter("1857", "Boost Error Threshold 4", Parameter.ECUDataType.ECUSingle, boostErrorTHR, 1, 1, Nothing)
        ' The four-byte gain blocks lie in memory as continuous under (2b50), continuous over
        ' (2b54), burst under (2b58) and burst over (2b5c). That is not the order in which they
        ' are declared below.
        Dim ContUnderBoostGains As New Parameter("2b50", "Continuous Under Boost Gains", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 4, 1, "F1", Nothing)
        ' Each gain block gets its own TwoDArray UserObject. Each passes Nothing as the axis
        ' channel, so none is tied to a live value.
        Dim BurstUnderBoostGains As New Parameter("2b58", "Burst Under Boost Gains", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 4, 1, "F1", Nothing)
        Dim ContOverBoostGains As New Parameter("2b54", "Continuous Over Boost Gains", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 4, 1, "F1", Nothing)
        Dim BurstOverBoostGains As New Parameter("2b5c", "Burst Over Boost Gains", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 4, 1, "F1", Nothing)
        ' 64 ECUDouble cells at two bytes each take 0x1080 to 0x10FF, ending just before
        ' FuelEngSpeedAxis at 0x1100. A longer curve would run into the fuel axes.
        Dim MAFCurve As New Parameter("1080", "MAF Curve (MAF Voltage)", Parameter.ECUDataType.ECUDouble, converter, 1, 64, MAFSig)
        ' The 16 cells step by 12.5 RPM, so raw 80 is 1000 RPM.
        Dim IdleSpeedTarget As New Parameter("1A70", "Engine Speed Target at Idle (Coolant Temp)", Parameter.ECUDataType.ECUSingle, New Single() {12.5F, 0, 0}, 16, 1, "F0", CoolantTemp)
        ' Cells step by 25 per count, so raw 40 reads 1000. The 16 cells span 1E70 to 1E7F and,
        ' like the idle target, are indexed on the 0691 coolant channel.
        Dim ReInjectionParam As New Parameter("1E70", "ReInjection (Coolant Temp)", Parameter.ECUDataType.ECUSingle, New Single() {25, 0, 0}, 16, 1, "F0", CoolantTemp)
        ' Uses the 0.5 step of the live Engine Load channel, so raw 200 reads 100.0 both here and
        ' in the log. The 16 cells at 18b0 to 18bf are indexed on the 25 RPM EngSpeed channel.
        Dim LoadLimitParam As New Parameter("18b0", "Load Limit (Engine Speed)", Parameter.ECUDataType.ECUSingle, New Single() {0.5F, 0, 0}, 16, 1, "F1", EngSpeed)
        ' The 16 single-byte cells span 0x2B60 to 0x2B6F and are indexed against Pamb. The same
        ' UserObject is listed under both Boost and Limits.
        Dim BoostLimitParam As New Parameter("2B60", "Boost Limit (Baro Press)", Parameter.ECUDataType.ECUSingle, boostConversion, 16, 1, Pamb)
        ' With step 1/255 and F2, raw 0 reads 0.00, raw 128 reads 0.50 and raw 255 reads 1.00. The
        ' 16 cells span 12A0 to 12AF.
        Dim MAFMAPBlendingParam As New Parameter("12A0", "MAF/MAP Blending (Engine Speed)", Parameter.ECUDataType.ECUSingle, New Single() {0.003921569F, 0, 0}, 16, 1, "F2", EngSpeed)
        ' Unity step with no offset, so cells show their raw bytes, 0 to 255. This table and Fuel
        ' Enrichment below are both indexed on IAT and both listed under Mafless Only.
        Dim IgnitionRetardParam As New Parameter("13B0", "Ignition Retard (IAT)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 16, 1, "F0", IAT)
        ' 0.0078125 is 1/128, so raw 128 reads 1.00. The LC, ALS and TC enrichment tables use the
        ' same step.
        Dim FuelEnrichmentParam As New Parameter("1670", "Fuel Enrichment (IAT)", Parameter.ECUDataType.ECUSingle, New Single() {0.0078125F, 0, 0}, 16, 1, "F2", IAT)

        ' Fuel maps
        Dim Fuelling As New Parameter("1120", "Fuelling (AFR)", Parameter.ECUDataType.ECUSingle, New Single() {0, 0, 1881.6F}, 16, 16, "F1", Nothing)
        ' The speed axis fills 1100 to 110F and the load axis 1110 to 111F. The 256 fuel cells
        ' therefore begin right after at 1120 and end at 121F. With the MAF curve, this leaves
        ' 1080 to 121F without gaps, so resizing any of these entries runs into a neighbour.
        Dim FuelEngSpeedAxis As New Parameter("1100", "Engine Speed (RPM)(Fuel)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 16, 1, "F0", EngSpeed)
        ' Speed axes are declared 16 by 1 and load axes 1 by 16, matching the two dimensions of
        ' their 16 by 16 map. The 8 by 8 maps pair 8 by 1 and 1 by 8 axes the same way.
        Dim FuelLoadAxis As New Parameter("1110", "Engine Load ()(Fuel)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 16, "F0", EngineLoad)
        ' 8 by 8 ECUDouble cells at two bytes each take 0x0E00 to 0x0E7F, so KnockRetard can
        ' start at 0x0E80. 3.0517578E-05 is 1/32768, the same step as InjectorScaleParam and
        ' PerMapFuelScaleParam.
        Dim FuellingTrim As New Parameter("0e00", "Fuelling Trim (AFR)", Parameter.ECUDataType.ECUDouble, New Single() {3.0517578E-05F, 0, 0}, 8, 8, "F2", Nothing)
        ' The trim speed axis at 1680 to 1687 starts right after the 16 Fuel Enrichment cells at
        ' 1670 to 167F, and the load axis follows at 1688 to 168F. They are separate objects from
        ' the fuel map axes, so the 8 by 8 trim map has its own breakpoints.
        Dim TrimEngSpeedAxis As New Parameter("1680", "Engine Speed (RPM)(Trim)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        Dim TrimLoadAxis As New Parameter("1688", "Engine Load ()(Trim)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 8, "F0", EngineLoad)

        ' Ignition maps
        Dim BaseIgnition As New Parameter("2100", "Base Ignition (Degrees)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 16, 16, "F0", Nothing)
        ' The speed axis spans 14d0 to 14df and the load axis 14e0 to 14ef. The tables they index
        ' lie elsewhere: the advance table at 2000 to 20FF and the base table at 2100 to 21FF.
        Dim IgnEngSpeedAxis As New Parameter("14d0", "Engine Speed (RPM)(Ignition)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 16, 1, "F0", EngSpeed)
        Dim IgnLoadAxis As New Parameter("14e0", "Engine Load ()(Ignition)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 16, "F0", EngineLoad)
        Dim IgnitionAdvance As New Parameter("2000", "Ignition Advance (Degrees)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 16, 16, "F0", Nothing)
        ' TotalIgnition uses address 2100, the same as BaseIgnition, and takes IgnitionAdvance at
        ' 2000 as its second source. All three are 16 by 16. 0x2000 plus 256 single-byte cells
        ' ends exactly at 0x20FF, so the two tables are adjacent. This is the only Parameter here
        ' built with its own New UnityConversion instead of the shared converter.
        Dim TotalIgnition As Parameter = New DualParameter("2100", "Total Ignition (Degrees)", Parameter.ECUDataType.ECUSingle, New UnityConversion, 16, 16, IgnitionAdvance, Nothing)

        ' Boost maps
        Dim BoostTarget As New Parameter("2B10", "Boost (Bar)", Parameter.ECUDataType.ECUSingle, boostConversion, 8, 8, Nothing)
        ' BoostTarget's 64 single-byte cells run from 2B10 to 2B4F, ending right before the
        ' continuous under boost gains at 2b50. Its own axes lie apart from it, at 1920 and 1928.
        Dim BoostEngSpeedAxis As New Parameter("1920", "Engine Speed (RPM)(Boost)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        ' With the 0.3922 step and F0, raw 128 reads 50.2 and shows as 50, while raw 255 shows as
        ' 100.
        Dim BoostThrottleAxis As New Parameter("1928", "Throttle (%)(Boost)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 1, 8, "F0", TPS)
        ' The minimum duty map spans 1F00 to 1F3F, away from the maximum duty map. Both still pass
        ' the same duty axes at 2AC0 and 2AC8.
        Dim MinBoostDuty As New Parameter("1F00", "Minimum Boost Duty (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 8, 8, "F1", Nothing)
        Dim DutyEngSpeedAxis As New Parameter("2AC0", "Engine Speed (RPM)(Duty)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        Dim DutyThrottleAxis As New Parameter("2AC8", "Throttle (%)(Duty)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 1, 8, "F0", TPS)
        ' From 2AC0 onward, these follow one another without gaps up to 2B5F: the duty speed axis,
        ' the duty throttle axis, this 64-cell map at 2AD0 to 2B0F, the boost target map and the
        ' four gain blocks. Boost Limit then begins at 2B60. Growing any of them would overlap the
        ' next.
        Dim MaxBoostDuty As New Parameter("2AD0", "Maximum Boost Duty (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 8, 8, "F1", Nothing)

        ' Knock map
        Dim KnockRetard As New Parameter("0e80", "Knock (Degrees)", Parameter.ECUDataType.ECUSignedSingle, New Single() {0.25F, 0, 0}, 8, 8, "F2", Nothing)
        ' The knock map is signed with a 0.25 step: raw -8 reads -2.00 and raw 8 reads 2.00. Its
        ' 64 cells span 0e80 to 0EBF, and its axes sit at 1700 to 1707 and 1708 to 170F.
        Dim KnockEngSpeedAxis As New Parameter("1700", "Engine Speed (RPM)(Knock))", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        Dim KnockLoadAxis As New Parameter("1708", "Engine Load ()(Knock)", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 8, "F0", EngineLoad)

        ' ###########################################################################
        ' 
        ' User objects
        ' 
        ' ###########################################################################

        Dim BoostErrorThrObj As New UserObject("Boost Error Thresholds", UserObject.UserObjectType.OneDCollection, False)
        With BoostErrorThrObj
            .Add(BoostErrorThr1)
            .Add(BoostErrorThr2)
            .Add(BoostErrorThr3)
            .Add(BoostErrorThr4)
        End With

        ' Every TwoDArray in this file holds exactly one Parameter. Any axis comes from that
        ' Parameter's own last constructor argument, not from a second Add.
        Dim ContinuousUnderBoost As New UserObject("Continuous Under Boost Gains", UserObject.UserObjectType.TwoDArray, False)
        With ContinuousUnderBoost
            .Add(ContUnderBoostGains)
        End With

        Dim BurstUnderBoost As New UserObject("Burst Under Boost Gains", UserObject.UserObjectType.TwoDArray, False)
        With BurstUnderBoost
            .Add(BurstUnderBoostGains)
        End With

        ' Turbo Dynamics adds these in declaration order: continuous under, burst under,
        ' continuous over, burst over. That differs from the address order of the gain blocks.
        Dim ContinuousOverBoost As New UserObject("Continuous Over Boost Gains", UserObject.UserObjectType.TwoDArray, False)
        With ContinuousOverBoost
            .Add(ContOverBoostGains)
        End With

        Dim BurstOverBoost As New UserObject("Burst Over Boost Gains", UserObject.UserObjectType.TwoDArray, False)
        With BurstOverBoost
            .Add(BurstOverBoostGains)
        End With

        ' Wraps the 64-cell MAF curve, whose index is the MAF Signal voltage channel. It is listed
        ' under Sensors.
        Dim MAFCalibrationType As New UserObject("MAF Calibration", UserObject.UserObjectType.TwoDArray, False)
        With MAFCalibrationType
            .Add(MAFCurve)
        End With

        Dim PerMapFuelScale As New UserObject("Per Map Fuel Scale", UserObject.UserObjectType.OneDValue, False)
        PerMapFuelScale.Add(PerMapFuelScaleParam)

        Dim SWMinorObj As New UserObject("SWMinorObj", UserObject.UserObjectType.OneDValue, False)
        With SWMinorObj
            .Add(SWMinor)
        End With

        Dim CurrentMapObj As New UserObject("Current Map", UserObject.UserObjectType.OneDValue, True)
        With CurrentMapObj
            .Add(CurrentMap)
        End With

        Dim ResetOnMapSwitchObj As New UserObject("Reset On Map Switch", UserObject.UserObjectType.OneDValue, False)
        With ResetOnMapSwitchObj
            .Add(ResetOnMapSwitch)
        End With

        Dim MapSwitchEnableObj As New UserObject("Map Switch Enable", UserObject.UserObjectType.OneDValue, False)
        With MapSwitchEnableObj
            .Add(MapSwitchEnable)
        End With

        ' Listed last in the Boost group, after Boost Limit.
        Dim BoostCeiling As New UserObject("Boost Ceiling", UserObject.UserObjectType.OneDValue, False)
        With BoostCeiling
            .Add(BoostCeilingParam)
        End With

        ' Adds the Off threshold before the two On thresholds, although IgnOffTP at 400a lies
        ' after both at 4006 and 4008. It also mixes one single-byte entry with two two-byte ones.
        Dim MapSwitchTPThresholds As New UserObject("MAP Switch TP Thresholds", UserObject.UserObjectType.OneDCollection, False)
        With MapSwitchTPThresholds
            .Add(IgnOffTP)
            .Add(IgnOnTP1)
            .Add(IgnOnTP2)
        End With

        Dim CELMapSwitching As New UserObject("Length of CEL pulse Map Switch", UserObject.UserObjectType.OneDValue, False)
        With CELMapSwitching
            .Add(CELFlashLength)
        End With

        Dim InjectorScale As New UserObject("Injector Scale", UserObject.UserObjectType.OneDValue, False)
        With InjectorScale
            .Add(InjectorScaleParam)
        End With

        Dim ClosedLoopFuelDisable As New UserObject("Closed Loop Fuel Disable", UserObject.UserObjectType.OneDValue, False)
        With ClosedLoopFuelDisable
            .Add(CLFuellingDisable)
        End With

        Dim IATSensorParameters As New UserObject("IAT Sensor Parameters", UserObject.UserObjectType.OneDCollection, False)
        With IATSensorParameters
            .Add(IATGradient)
            .Add(IATOffset)
        End With

        Dim IAM As New UserObject("IAM", UserObject.UserObjectType.OneDValue, True)
        With IAM
            .Add(IAMMultiplier)
        End With

        Dim IAMControl As New UserObject("IAM Control", UserObject.UserObjectType.OneDCollection, False)
        With IAMControl
            .Add(IAMAfterReset)
            .Add(IAMIgnAdvThresh)
        End With

        Dim VehicleSpeedLimit As New UserObject("Vehicle Speed Limit", UserObject.UserObjectType.OneDCollection, False)
        With VehicleSpeedLimit
            .Add(SpeedLimit1)
            .Add(SpeedLimit2)
            .Add(SpeedLimit3)
        End With

        ' Adds limit 1 first although its address 2BAE is the highest of the five, so the shown
        ' order follows the numbering rather than memory.
        Dim EngineSpeedLimit As New UserObject("Engine Speed Limit", UserObject.UserObjectType.OneDCollection, False)
        With EngineSpeedLimit
            .Add(RPMLimit1)
            .Add(RPMLimit2)
            .Add(RPMLimit3)
            .Add(RPMLimit4)
            .Add(RPMLimit5)
        End With

        ' Labelled Idle and listed first in the Idle group. It holds the 16 targets at 1A70 to
        ' 1A7F.
        Dim VariableIdleSpeed As New UserObject("Idle", UserObject.UserObjectType.TwoDArray, False)
        With VariableIdleSpeed
            .Add(IdleSpeedTarget)
        End With

        Dim ReInjection As New UserObject("ReInjection", UserObject.UserObjectType.TwoDArray, False)
        With ReInjection
            .Add(ReInjectionParam)
        End With

        Dim LoadLimit As New UserObject("Load Limit", UserObject.UserObjectType.TwoDArray, False)
        With LoadLimit
            .Add(LoadLimitParam)
        End With

        Dim BoostLimit As New UserObject("Boost Limit", UserObject.UserObjectType.TwoDArray, False)
        With BoostLimit
            .Add(BoostLimitParam)
        End With

        Dim PerCylIgnSettings As New UserObject("Per Cylinder Ignition Settings", UserObject.UserObjectType.OneDCollection, False)
        With PerCylIgnSettings
            .Add(PerCylIgnFlag)
            .Add(ThrottleThreshU)
            .Add(ThrottleThreshD)
            .Add(LowThrottleSpd1U)
            .Add(LowThrottleSpd1D)
            .Add(LowThrottleSpd2U)
            .Add(LowThrottleSpd2D)
        End With

        Dim PerCylIgnTrimOpenThrottle As New UserObject("Per Cyl Ign Trim Open Throttle", UserObject.UserObjectType.TwoDArray, False)
        PerCylIgnTrimOpenThrottle.Add(PerCylTrimOpenThrottle)
        Dim PerCylIgnTrimHighRevs As New UserObject("Per Cyl Ign Trim LowT High Revs", UserObject.UserObjectType.TwoDArray, False)
        PerCylIgnTrimHighRevs.Add(PerCylTrimHighRevs)
        Dim PerCylIgnTrimMidRevs As New UserObject("Per Cyl Ign Trim LowT Mid Revs", UserObject.UserObjectType.TwoDArray, False)
        PerCylIgnTrimMidRevs.Add(PerCylTrimMidRevs)
        Dim PerCylIgnTrimLowRevs As New UserObject("Per Cyl Ign Trim LowT Low Revs", UserObject.UserObjectType.TwoDArray, False)
        PerCylIgnTrimLowRevs.Add(PerCylTrimLowRevs)

        Dim MAPsensor As New UserObject("MAP Sensor", UserObject.UserObjectType.OneDCollection, False)
        With MAPsensor
            .Add(MAPBoostGradient)
            .Add(MAPBoostOffset)
            .Add(MAPBaroGradient)
            .Add(MAPBaroOffset)
            .Add(MAPBaroSSMGradient)
            .Add(MAPBaroSSMOffset)
        End With

        ' The only ByteSelList in this file. It holds MaflessSelect, whose two choices were
        ' registered right after it was created, and it is the first entry under Mafless Only.
        Dim Mafless As New UserObject("MAFless Enable", UserObject.UserObjectType.ByteSelList, False)
        Mafless.Add(MaflessSelect)

        ' Added to Sensors, not to Mafless Only.
        Dim MAFless_mafScale As New UserObject("MAF Sensor Scale", UserObject.UserObjectType.OneDValue, False)
        With MAFless_mafScale
            .Add(MAFScale)
        End With

        Dim ignitionRetard As New UserObject("Ignition Retard", UserObject.UserObjectType.TwoDArray, False)
        With ignitionRetard
            .Add(IgnitionRetardParam)
        End With

        Dim FuelEnrichment As New UserObject("Fuel Enrichment", UserObject.UserObjectType.TwoDArray, False)
        With FuelEnrichment
            .Add(FuelEnrichmentParam)
        End With

        Dim BasefuelCells As New UserObject("Fuel Map", UserObject.UserObjectType.ThreeDMap, False)
        With BasefuelCells
            ' Every ThreeDMap in this file adds the table first, then the engine speed axis, then
            ' the load or throttle axis. New maps follow the same order.
            .Add(Fuelling)
            .Add(FuelEngSpeedAxis)
            .Add(FuelLoadAxis)
        End With

        ' Trims, Total Ignition and Knock Control are the three ThreeDMaps built with True as the
        ' third argument; the others pass False.
        Dim Trims As New UserObject("Fuel Trims", UserObject.UserObjectType.ThreeDMap, True)
        With Trims
            .Add(FuellingTrim)
            .Add(TrimEngSpeedAxis)
            .Add(TrimLoadAxis)
        End With

        Dim IgnitionBaseMap As New UserObject("Ignition Base Map", UserObject.UserObjectType.ThreeDMap, False)
        With IgnitionBaseMap
            .Add(BaseIgnition)
            ' The Base, Advance and Total ignition maps all pass these same two axis Parameter
            ' objects.
            .Add(IgnEngSpeedAxis)
            .Add(IgnLoadAxis)
        End With

        Dim IgnitionAdvanceMap As New UserObject("Ignition Advance Map", UserObject.UserObjectType.ThreeDMap, False)
        With IgnitionAdvanceMap
            .Add(IgnitionAdvance)
            .Add(IgnEngSpeedAxis)
            .Add(IgnLoadAxis)
        End With

        Dim TotalIgnitionMap As New UserObject("Total Ignition Map", UserObject.UserObjectType.ThreeDMap, True)
        With TotalIgnitionMap
            .Add(TotalIgnition)
            .Add(IgnEngSpeedAxis)
            .Add(IgnLoadAxis)
        End With

        Dim BoostTargetMap As New UserObject("Boost Target Map", UserObject.UserObjectType.ThreeDMap, False)
        With BoostTargetMap
            .Add(BoostTarget)
            .Add(BoostEngSpeedAxis)
            .Add(BoostThrottleAxis)
        End With

        ' Declared before the maximum duty map, but the Boost group adds the maximum map first.
        Dim MinBoostDutyMap As New UserObject("Min Boost Duty Map", UserObject.UserObjectType.ThreeDMap, False)
        With MinBoostDutyMap
            .Add(MinBoostDuty)
            .Add(DutyEngSpeedAxis)
            .Add(DutyThrottleAxis)
        End With

        Dim MaxBoostDutyMap As New UserObject("Max Boost Duty Map", UserObject.UserObjectType.ThreeDMap, False)
        With MaxBoostDutyMap
            .Add(MaxBoostDuty)
            .Add(DutyEngSpeedAxis)
            .Add(DutyThrottleAxis)
        End With

        Dim KnockControlMap As New UserObject("Knock Control Map", UserObject.UserObjectType.ThreeDMap, True)
        With KnockControlMap
            .Add(KnockRetard)
            .Add(KnockEngSpeedAxis)
            .Add(KnockLoadAxis)
        End With

        ' Listed last in Sensors. Its 16 blend factors at 12A0 are indexed on the 25 RPM EngSpeed
        ' channel.
        Dim MAFMAPBlending As New UserObject("MAF/MAP Blending", UserObject.UserObjectType.TwoDArray, False)
        With MAFMAPBlending
            .Add(MAFMAPBlendingParam)
        End With

        ' ###########################################################################
        ' 
        ' Primary Tree Groups
        ' 
        ' ###########################################################################

        Dim fuel As New TreeObject("Fuel")
        With fuel
            .Add(BasefuelCells)
            .Add(InjectorScale)
            .Add(PerMapFuelScale)
            ' ReInjection is also listed under Idle. Both groups hold the same UserObject.
            .Add(ReInjection)
            .Add(Trims)
            .Add(ClosedLoopFuelDisable)
        End With

        Dim ignition As New TreeObject("Ignition")
        With ignition
            .Add(IgnitionBaseMap)
            .Add(IgnitionAdvanceMap)
            .Add(TotalIgnitionMap)
        End With

        Dim boost As New TreeObject("Boost")
        With boost
            .Add(BoostTargetMap)
            .Add(MaxBoostDutyMap)
            .Add(MinBoostDutyMap)
            ' MAPsensor is also listed under Sensors.
            .Add(MAPsensor)
            .Add(BoostLimit)
            .Add(BoostCeiling)
        End With

        Dim TurboDynamics As New TreeObject("Turbo Dynamics")
        With TurboDynamics
            .Add(BoostErrorThrObj)
            .Add(ContinuousUnderBoost)
            .Add(BurstUnderBoost)
            .Add(ContinuousOverBoost)
            .Add(BurstOverBoost)
        End With

        Dim idle As New TreeObject("Idle")
        With idle
            .Add(VariableIdleSpeed)
            .Add(ReInjection)
        End With

        Dim KNOCKCONTROL As New TreeObject("Knock Control")
        With KNOCKCONTROL
            .Add(KnockControlMap)
            .Add(IAM)
            .Add(IAMControl)
        End With

        ' Starts with the MAP sensor collection that Boost also shows, then the three MAF entries:
        ' scale, curve and the MAF/MAP blend.
        Dim sensors As New TreeObject("Sensors")
        With sensors
            .Add(MAPsensor)
            .Add(MAFless_mafScale)
            .Add(MAFCalibrationType)
            .Add(MAFMAPBlending)
        End With

        ' Receives four entries here. A fifth, Vehicle Speed Fuel Cut RPM, is added once the
        ' motorsport objects exist further down.
        Dim LIMITS As New TreeObject("Limits")
        With LIMITS
            .Add(EngineSpeedLimit)
            .Add(VehicleSpeedLimit)
            .Add(LoadLimit)
            .Add(BoostLimit)
        End With

        ' Collects the MAFless selector, the IAT sensor calibration and the two IAT-indexed
        ' tables, Ignition Retard and Fuel Enrichment.
        Dim MaflessOnly As New TreeObject("Mafless Only")
        With MaflessOnly
            .Add(Mafless)
            .Add(IATSensorParameters)
            .Add(ignitionRetard)
            .Add(FuelEnrichment)
        End With

        ' CEL receives the map-switch pulse length first, then whatever ssmObjects.CreateSSMUserObject(True)
        ' returns.
        Dim ssmObjects As CreateSSMUserObject9798
        Dim CEL As New TreeObject("CEL")
        With CEL
            .Add(CELMapSwitching)
            ' The instance is created inside the With block just before its one use. Only the
            ' object its call returns is kept in the tree.
            ssmObjects = New CreateSSMUserObject9798
            .Add(ssmObjects.CreateSSMUserObject(True))
        End With

        Dim MapSwitching As New TreeObject("Map Switching")
        With MapSwitching
            .Add(CurrentMapObj)
            .Add(MapSwitchEnableObj)
            .Add(ResetOnMapSwitchObj)
            ' CELMapSwitching is also listed under CEL.
            .Add(CELMapSwitching)
            .Add(MapSwitchTPThresholds)
        End With

        ' ###########################################################################
        ' 
        ' Data Logger
        ' 
        ' ###########################################################################

        Dim SSMLogTable As New Parameter("4080", "SSM Log Table", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 128, 1, "F0", Nothing)
        ' 128 ECUDouble entries start at 4080. At two bytes each they run to 0x417F.
        Dim TableLogger As New UserObject("Table Logger", UserObject.UserObjectType.LogParam, False)
        ' SSMLogTable is the only LogParam here with more than one cell. Every other logger entry
        ' wraps a single 1 by 1 channel.
        TableLogger.Add(SSMLogTable)

        Dim InjectorOpenTime As New UserObject("Injector Opening Time (ms)", UserObject.UserObjectType.LogParam, False)
        InjectorOpenTime.Add(InjOpenTime)

        Dim InjectorOpenLag As New UserObject("Injector Opening Lag (ms)", UserObject.UserObjectType.LogParam, False)
        InjectorOpenLag.Add(InjOpenLag)

        Dim LoadDataloggerParameter As New UserObject("Engine Load", UserObject.UserObjectType.LogParam, False)
        ' Logs the 0.5-step channel that the fuel, ignition, trim and knock load axes pass as
        ' their index.
        LoadDataloggerParameter.Add(EngineLoad)

        Dim InjectorOpenTime1 As New UserObject("Injector 1 Opening Time (ms)", UserObject.UserObjectType.LogParam, False)
        InjectorOpenTime1.Add(Inj1OpenTime)

        ' Logs the voltage channel that also indexes the MAF curve.
        Dim Mafsnsr As New UserObject("MAF Signal", UserObject.UserObjectType.LogParam, False)
        Mafsnsr.Add(MAFSig)

        Dim Maf As New UserObject("MAF Measure", UserObject.UserObjectType.LogParam, False)
        Maf.Add(MAFMeasure)

        Dim MonitorDataloggerParameter As New UserObject("Throttle Rate", UserObject.UserObjectType.LogParam, False)
        MonitorDataloggerParameter.Add(TPSR)

        Dim currentAFR As New UserObject("Current AFR", UserObject.UserObjectType.LogParam, False)
        currentAFR.Add(RequestedAFR)

        ' Chr(176) inserts the degree sign. The Fine Ign Correction, Coolant Temperature, Intake
        ' Air Temperature and True Ignition labels below are built the same way.
        Dim TEMPCORRECTION As New UserObject("Temp Correction (" + Chr(176) + "C)", UserObject.UserObjectType.LogParam, False)
        TEMPCORRECTION.Add(CoolantAFREnrichment)

        Dim LambdaSignalDataloggerParameter As New UserObject("Lambda Signal", UserObject.UserObjectType.LogParam, False)
        LambdaSignalDataloggerParameter.Add(WideLambda)

        Dim AverageLambdaFuelCorr As New UserObject("Avg CL Fuel Correction", UserObject.UserObjectType.LogParam, False)
        AverageLambdaFuelCorr.Add(FuellingTrimAverage)

        Dim FineLearnedFuelCorr As New UserObject("Fine Fuel Correction", UserObject.UserObjectType.LogParam, False)
        FineLearnedFuelCorr.Add(FineFuelTrim)

        Dim WGDC As New UserObject("Wastegate Duty (%)", UserObject.UserObjectType.LogParam, False)
        WGDC.Add(WastegateDuty)

        Dim FineLearnedIgnCorr As New UserObject("Fine Ign Correction (" + Chr(176) + ")", UserObject.UserObjectType.LogParam, False)
        FineLearnedIgnCorr.Add(FineIgnTrim)

        Dim ThrottelPositionMonitorDataLoggerParameter As New UserObject("Throttle Position (%)", UserObject.UserObjectType.LogParam, False)
        ThrottelPositionMonitorDataLoggerParameter.Add(TPS)

        Dim VSS As New UserObject("Vehicle Speed (mph)", UserObject.UserObjectType.LogParam, False)
        VSS.Add(VehicleSpeed)

        Dim CoolantTemperatureMonitorDataLoggerParameter As New UserObject("Coolant Temperature (" + Chr(176) + "C)", UserObject.UserObjectType.LogParam, False)
        CoolantTemperatureMonitorDataLoggerParameter.Add(ECT)

        ' Sits right after the 0f37 coolant entry in the logger. Both coolant readings therefore
        ' appear side by side: step 1 with offset -50, and the 0.625, -40 table channel.
        Dim CoolantTempLUT As New UserObject("Coolant Temp (LUT)", UserObject.UserObjectType.LogParam, False)
        CoolantTempLUT.Add(CoolantTemp)

        Dim EngSpd_25 As New UserObject("Engine Speed (25 rpm)", UserObject.UserObjectType.LogParam, False)
        EngSpd_25.Add(EngSpeed)

        ' Engine Speed (25 rpm) and this 50 rpm entry are the first two logger entries. The 50 rpm
        ' channel is also the index of the FFS RPM table.
        Dim EngSpd_50 As New UserObject("Engine Speed (50 rpm)", UserObject.UserObjectType.LogParam, False)
        EngSpd_50.Add(EngSpeed50)

        Dim MaxLambdaApprox As New UserObject("Max Lambda", UserObject.UserObjectType.LogParam, False)
        MaxLambdaApprox.Add(MaxLambda)

        Dim MinLambdaApprox As New UserObject("Min Lambda", UserObject.UserObjectType.LogParam, False)
        MinLambdaApprox.Add(MinLambda)

        Dim CoarseFuelCorr As New UserObject("Coarse Fuel", UserObject.UserObjectType.LogParam, False)
        CoarseFuelCorr.Add(CoarseFuelTrim)

        Dim BarometricPressMonitorDataLoggerParameter As New UserObject("Barometric Pressure (Bar)", UserObject.UserObjectType.LogParam, False)
        BarometricPressMonitorDataLoggerParameter.Add(BaroPress)

        ' Logs Pamb, the index of the Boost Limit table, right after the 0f40 barometric entry.
        Dim BaroLUTpress As New UserObject("Barometric Pressure (LUT)", UserObject.UserObjectType.LogParam, False)
        BaroLUTpress.Add(Pamb)

        Dim MAPSensor1 As New UserObject("Manifold Pressure (Bar)", UserObject.UserObjectType.LogParam, False)
        MAPSensor1.Add(ManifoldPress)

        Dim IAMstep As New UserObject("IAM Search Step", UserObject.UserObjectType.LogParam, False)
        IAMstep.Add(IAMsearchstep)

        Dim IAMLog As New UserObject("IAM", UserObject.UserObjectType.LogParam, False)
        IAMLog.Add(IgnAdvMultiplier)

        Dim IntakeTemperatureSensor As New UserObject("Intake Air Temperature (" + Chr(176) + "C)", UserObject.UserObjectType.LogParam, False)
        IntakeTemperatureSensor.Add(IAT)

        Dim newKnockCountParam As New UserObject("Cyclical Knock Count", UserObject.UserObjectType.LogParam, False)
        newKnockCountParam.Add(KnockCount)

        Dim TrueIgn As New UserObject("True Ignition (" + Chr(176) + ")", UserObject.UserObjectType.LogParam, False)
        TrueIgn.Add(TrueIgnition)

        ' Motorsport live data
        Dim KnockCount1 As New Parameter("0f24", "Knock Count 1", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' The four counters are consecutive bytes 0f24 to 0f27, between Ignition advance at 0f23
        ' and Fine Learned Ign Corr at 0f28.
        Dim KnockCount2 As New Parameter("0f25", "Knock Count 2", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim KnockCount3 As New Parameter("0f26", "Knock Count 3", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim KnockCount4 As New Parameter("0f27", "Knock Count 4", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' With factor 1 and offset -65, raw 0 reads -65.0 and raw 65 reads 0.0. The six retard
        ' settings at 1528 to 152D use the same array.
        Dim LateSparkAngle As New Parameter("0B3C", "Late Spark Angle", Parameter.ECUDataType.ECUSingle, New Single() {1, -65, 0}, 1, 1, "F1", Nothing)
        ' 0.390625 is 100/256, as for TPS, so raw 128 reads 50.0. The rotating fuel cut channel at
        ' 0B42 uses the same step.
        Dim LCLateSparkFiring As New Parameter("0b3e", "LC Late Spark Percent Firing", Parameter.ECUDataType.ECUSingle, New Single() {0.390625F, 0, 0}, 1, 1, "F1", Nothing)
        Dim LCRotFuelCut As New Parameter("0B42", "LC Rotating Fuel Cut Percent", Parameter.ECUDataType.ECUSingle, New Single() {0.390625F, 0, 0}, 1, 1, "F1", Nothing)
        Dim LCFuelEnrich As New Parameter("0B45 ", "LC Fuel Enrich   ", Parameter.ECUDataType.ECUSingle, New Single() {0.0078125F, 0, 0}, 1, 1, "F2", Nothing)
        Dim LCCurrentState As New Parameter("0B46", "LC Current State   ", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' This single byte is the index of six 8-cell tables: the LC enrichment, fuel cut and late
        ' spark tables, and the TC fuel enrich, fuel cut and late spark tables. It is also logged
        ' as LC RPM Lookup when MotorSport is set.
        Dim LCRPMLookup As New Parameter("0B47", "LC RPM Lookup byte ", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim FuelCutTimerParam As New Parameter("09ad", "Fuel Cut Timer", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim ALSLCFlags As New Parameter("0B4A", "ELC_ALS_LC_FLAGS", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim ExIOFlagsInv As New Parameter("0B4B", "EXIO_USER_DI_FLAGS_NINV", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        Dim ExIOFlags As New Parameter("0B4C", "EXIO_DI_FLAGS", Parameter.ECUDataType.ECUSingle, converter, 1, 1, Nothing)
        ' Step 0.01 with F2, so raw 150 reads 1.50. It is the index of the TC RPM table as well as
        ' a logged channel.
        Dim TCTimerCountParam As New Parameter("0B4D", "ELC_TC_TIMER_COUNT", Parameter.ECUDataType.ECUSingle, New Single() {0.01F, 0, 0}, 1, 1, "F2", Nothing)
        ' Two bytes at 0B4e and 0B4f with a 3.125 step, so raw 1280 reads 4000.00. The FFS centre
        ' at 0B50 and the LC minimum and maximum engine speeds at 1502 and 1504 use the same step.
        Dim LCCentreRPM As New Parameter("0B4e", "ELC_LC_LAUNCH_CENTRE_RPM", Parameter.ECUDataType.ECUDouble, New Single() {3.125F, 0, 0}, 1, 1, "F2", Nothing)
        Dim FFSCentreRPM As New Parameter("0B50", "ELC_FFS_LAUNCH_CENTRE_RPM", Parameter.ECUDataType.ECUDouble, New Single() {3.125F, 0, 0}, 1, 1, "F2", Nothing)
        ' Uses the same boostConversion as the LC Boost Target setting at 152E, so the logged
        ' demand and the configured target share one scale.
        Dim LCDemandBoostTarget As New Parameter("0B54", "ELC_LC_DEMAND_BOOST_TARGET", Parameter.ECUDataType.ECUSingle, boostConversion, 1, 1, Nothing)

        ' Motorsport calibration
        Dim VehicleSpeedRPMLimit As New Parameter("16cf", "Vehicle Speed rpm limit", Parameter.ECUDataType.ECUSingle, New Single() {25, 0, 0}, 1, 1, "F0", Nothing)
        ' 1.2430081 is practically the 1.243 factor used by the Speed Limit entries.
        Dim VSArmThreshParam As New Parameter("1500", "Vehicle Speed Arm Threshold", Parameter.ECUDataType.ECUSingle, New Single() {1.2430081F, 0, 0}, 1, 1, "F0", Nothing)
        ' The arm and TC thresholds are consecutive bytes 1500 and 1501. With F0, raw 100 reads
        ' 124.3 and shows as 124.
        Dim VSTCThreshParam As New Parameter("1501", "Vehicle Speed Torque Control Threshold", Parameter.ECUDataType.ECUSingle, New Single() {1.2430081F, 0, 0}, 1, 1, "F0", Nothing)
        ' Raw 1600 reads 5000 with the 3.125 step. From the arm threshold at 1500 through TC RPM
        ' ending at 1537, the motorsport settings leave no byte unused. Each entry's size
        ' therefore fixes where the next one starts.
        Dim LCMinEngSpdParam As New Parameter("1502", "Launch Control Min engine speed", Parameter.ECUDataType.ECUDouble, New Single() {3.125F, 0, 0}, 1, 1, "F0", Nothing)
        Dim LCMaxEngSpdParam As New Parameter("1504", "Launch Control Max engine speed", Parameter.ECUDataType.ECUDouble, New Single() {3.125F, 0, 0}, 1, 1, "F0", Nothing)
        ' 0.39215687 is 100/255, so raw 255 reads 100.0. The LC and TC percent tables below use
        ' the same factor.
        Dim PcMinMaxLCEngSpdParam As New Parameter("1506", "Pc Min Max LC Eng Spd", Parameter.ECUDataType.ECUSingle, New Single() {0.39215687F, 0, 0}, 1, 1, "F1", Nothing)
        ' All six retard angles share the scale {1, -65, 0}. The LateSparkAngle log channel also
        ' carries -65 as its second element.
        Dim LCRetardUnderParam As New Parameter("1528", "LC Ignition Retard Angle Under Target", Parameter.ECUDataType.ECUSingle, New Single() {1, -65, 0}, 1, 1, "F0", Nothing)
        Dim LCRetardOverParam As New Parameter("1529", "LC Ignition Retard Angle Over Target", Parameter.ECUDataType.ECUSingle, New Single() {1, -65, 0}, 1, 1, "F0", Nothing)
        ' With the -65 offset, raw 45 reads -20, raw 65 reads 0 and raw 255 reads 190.
        Dim FFSRetardUnderParam As New Parameter("152A", "FFS Ignition Retard Angle Under Target", Parameter.ECUDataType.ECUSingle, New Single() {1, -65, 0}, 1, 1, "F0", Nothing)
        Dim FFSRetardOverParam As New Parameter("152B", "FFS Ignition Retard Angle Over Target", Parameter.ECUDataType.ECUSingle, New Single() {1, -65, 0}, 1, 1, "F0", Nothing)
        Dim TCRetardUnderParam As New Parameter("152C", "TC Ignition Retard Angle Under Target", Parameter.ECUDataType.ECUSingle, New Single() {1, -65, 0}, 1, 1, "F0", Nothing)
        Dim TCRetardOverParam As New Parameter("152D", "TC Ignition Retard Angle Over Target", Parameter.ECUDataType.ECUSingle, New Single() {1, -65, 0}, 1, 1, "F0", Nothing)
        Dim LCBoostTargetParam As New Parameter("152E", "LC Boost Target (Bar)", Parameter.ECUDataType.ECUSingle, boostConversion, 1, 1, Nothing)
        ' Reads through the boostConversion built with -1, not the instance built with 0 that the
        ' boost error thresholds use.
        Dim TCFFSBoostDeltaParam As New Parameter("152F", "TC FFS Boost Delta (Bar)", Parameter.ECUDataType.ECUSingle, boostConversion, 1, 1, Nothing)
        ' Two bytes at 2770 and 2771, right after the FFS RPM table at 2768 to 276F.
        Dim ALSICVOverrideParam As New Parameter("2770", "ALS ICV Override", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        Dim ExIOUserBitThreshParam As New Parameter("1507", "EXIO_USER_BIT_THRESH", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        Dim SwitchMaskInvertParam As New Parameter("1508", "SwitchMaskInvert", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        ' Two bytes at 150E and 150F, filling the space between the Map Switch Mask at 150D and
        ' the LC enrichment table at 1510.
        Dim ExIOUserBitAddrParam As New Parameter("150E", "EXIO_USER_BIT_ADDR", Parameter.ECUDataType.ECUDouble, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        ' The five masks are consecutive bytes 1509 to 150D. All have unity steps with F0, so the
        ' raw byte shows unchanged.
        Dim LCSwitchMaskParam As New Parameter("1509", "Launch Control Switch Mask", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        Dim FSSwitchMaskParam As New Parameter("150A", "Flat Foot Shift Switch Mask", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        Dim ALSSwitchMaskParam As New Parameter("150B", "Anti Lag Switch Mask", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        Dim ClutchSwitchMaskParam As New Parameter("150C", "Clutch Switch Mask", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        Dim MapSwitchMaskParam As New Parameter("150D", "Map Switch Mask", Parameter.ECUDataType.ECUSingle, New Single() {1, 0, 0}, 1, 1, "F0", Nothing)
        ' The LC enrichment, fuel cut and late spark tables hold 8 cells each at 1510, 1518 and
        ' 1520, all indexed against LCRPMLookup. The single retard bytes follow at 1528 to 152D,
        ' the boost bytes at 152E and 152F, and TCRPM at 1530.
        Dim LCEnrichmentParam As New Parameter("1510", "LC Enrichment Table (LC RPM)", Parameter.ECUDataType.ECUSingle, New Single() {0.0078125F, 0, 0}, 8, 1, "F2", LCRPMLookup)
        Dim LCFuelCutParam As New Parameter("1518", "LC Fuel Cut Percent (LC RPM)", Parameter.ECUDataType.ECUSingle, New Single() {0.39215687F, 0, 0}, 8, 1, "F1", LCRPMLookup)
        Dim LCLateSparkParam As New Parameter("1520", "LC Late SparkPercent (LC RPM)", Parameter.ECUDataType.ECUSingle, New Single() {0.39215687F, 0, 0}, 8, 1, "F1", LCRPMLookup)
        ' TCRPM is indexed against TCTimerCountParam and FFSRPM against EngSpeed50. Both share the
        ' {31.25, 2500, 0} scale.
        Dim TCRPMParam As New Parameter("1530", "TC RPM", Parameter.ECUDataType.ECUSingle, New Single() {31.25F, 2500, 0}, 8, 1, "F0", TCTimerCountParam)
        ' The TC enrich, fuel cut and late spark tables sit at 2750, 2758 and 2760, eight cells
        ' each. Like the LC tables, they pass the LC RPM lookup byte as their index.
        Dim TCFuelEnrichParam As New Parameter("2750", "TC Fuel Enrich", Parameter.ECUDataType.ECUSingle, New Single() {0.0078125F, 0, 0}, 8, 1, "F2", LCRPMLookup)
        Dim TCFuelCutParam As New Parameter("2758", "TC Fuel Cut Percent (LC RPM)", Parameter.ECUDataType.ECUSingle, New Single() {0.39215687F, 0, 0}, 8, 1, "F1", LCRPMLookup)
        Dim TCLateSparkParam As New Parameter("2760", "TC Late SparkPercent (LC RPM)", Parameter.ECUDataType.ECUSingle, New Single() {0.39215687F, 0, 0}, 8, 1, "F1", LCRPMLookup)
        ' The only table indexed on the 50 RPM channel at 066c. Its 8 cells span 2768 to 276F.
        Dim FFSRPMParam As New Parameter("2768", "FFS RPM", Parameter.ECUDataType.ECUSingle, New Single() {31.25F, 2500, 0}, 8, 1, "F0", EngSpeed50)
        Dim ALSEngSpeedAxis As New Parameter("26a0", "Engine Speed (RPM)(ALS)", Parameter.ECUDataType.ECUSingle, New Single() {50, 0, 0}, 8, 1, "F0", EngSpeed)
        Dim ALSThrottleAxis As New Parameter("26A8", "Throttle (%)(Duty)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 1, 8, "F0", TPS)
        ' The fuel cut and late spark maps hold 64 cells each, at 26b0 to 26EF and 26f0 to 272F,
        ' and share the ALS axes at 26a0 and 26A8. The 16-cell retard and enrichment tables follow
        ' at 2730 and 2740.
        Dim ALSFuelCutParam As New Parameter("26b0", "Fuel Cut (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 8, 8, "F1", Nothing)
        ' Same step as the fuel cut map but formatted F0, so raw 128 shows as 50 here and as 50.2
        ' there.
        Dim ALSLateSparkParam As New Parameter("26f0", "Late Spark (%)", Parameter.ECUDataType.ECUSingle, New Single() {0.3922F, 0, 0}, 8, 8, "F0", Nothing)
        ' The retard table is indexed on ManifoldPress, so it follows the shared boostConversion
        ' scaling of that channel.
        Dim ALSRetardParam As New Parameter("2730", "ALS Ignition Retard Angle (Boost)", Parameter.ECUDataType.ECUSingle, New Single() {1, -65, 0}, 16, 1, "F0", ManifoldPress)
        ' Indexed on TPS with the 1/128 step, so raw 160 reads 1.25. Its 16 cells at 2740 to 274F
        ' end just before TC Fuel Enrich at 2750. With the TC tables, FFS RPM and ALS ICV
        ' Override, the region 26a0 to 2771 has no gaps.
        Dim ALSEnrichmentParam As New Parameter("2740", "ALS Enrichment (Throttle)", Parameter.ECUDataType.ECUSingle, New Single() {0.0078125F, 0, 0}, 16, 1, "F2", TPS)

        ' Wraps the 25-step limit at 16cf, so raw 280 reads 7000. Unlike the other motorsport
        ' objects, it is placed in Limits in every build.
        Dim VehicleSpeedFuelCutRPM As New UserObject("Vehicle Speed Fuel Cut RPM", UserObject.UserObjectType.OneDValue, False)
        With VehicleSpeedFuelCutRPM
            .Add(VehicleSpeedRPMLimit)
        End With

        Dim VSArmThreshold As New UserObject("Vehicle Speed Arm Threshold", UserObject.UserObjectType.OneDValue, False)
        With VSArmThreshold
            .Add(VSArmThreshParam)
        End With

        Dim VSTCThreshold As New UserObject("Vehicle Speed TC Threshold", UserObject.UserObjectType.OneDValue, False)
        With VSTCThreshold
            .Add(VSTCThreshParam)
        End With

        Dim LCMinEngSpd As New UserObject("LC Min Eng Spd", UserObject.UserObjectType.OneDValue, False)
        With LCMinEngSpd
            .Add(LCMinEngSpdParam)
        End With

        Dim LCMaxEngSpd As New UserObject("LC Max Eng Spd", UserObject.UserObjectType.OneDValue, False)
        With LCMaxEngSpd
            .Add(LCMaxEngSpdParam)
        End With

        Dim PcMinMaxLCEngSpd As New UserObject("% Min Max LC Eng Spd", UserObject.UserObjectType.OneDValue, False)
        With PcMinMaxLCEngSpd
            .Add(PcMinMaxLCEngSpdParam)
        End With

        ' Each of the six retard bytes at 1528 to 152D gets its own one-value UserObject. The
        ' Launch Control, Flat Shift and Traction Control groups each take their own under and
        ' over pair.
        Dim LCRetardUnder As New UserObject("LC Ignition Retard Angle Under Target", UserObject.UserObjectType.OneDValue, False)
        With LCRetardUnder
            .Add(LCRetardUnderParam)
        End With

        Dim LCRetardOver As New UserObject("LC Ignition Retard Angle Over Target", UserObject.UserObjectType.OneDValue, False)
        With LCRetardOver
            .Add(LCRetardOverParam)
        End With

        Dim FSRetardUnder As New UserObject("FS Ignition Retard Angle Under Target", UserObject.UserObjectType.OneDValue, False)
        With FSRetardUnder
            .Add(FFSRetardUnderParam)
        End With

        Dim FSRetardOver As New UserObject("FS Ignition Retard Angle Over Target", UserObject.UserObjectType.OneDValue, False)
        With FSRetardOver
            .Add(FFSRetardOverParam)
        End With

        Dim TCRetardUnder As New UserObject("TC Ignition Retard Angle Under Target", UserObject.UserObjectType.OneDValue, False)
        With TCRetardUnder
            .Add(TCRetardUnderParam)
        End With

        Dim TCRetardOver As New UserObject("TC Ignition Retard Angle Over Target", UserObject.UserObjectType.OneDValue, False)
        With TCRetardOver
            .Add(TCRetardOverParam)
        End With

        Dim LCBoostTarget As New UserObject("LC Boost Target (Bar)", UserObject.UserObjectType.OneDValue, False)
        With LCBoostTarget
            .Add(LCBoostTargetParam)
        End With

        Dim TCFSBoostDelta As New UserObject("TC FS Boost Delta (Bar)", UserObject.UserObjectType.OneDValue, False)
        With TCFSBoostDelta
            .Add(TCFFSBoostDeltaParam)
        End With

        Dim ALSICVOverride As New UserObject("ALS ICV Override", UserObject.UserObjectType.OneDValue, False)
        With ALSICVOverride
            .Add(ALSICVOverrideParam)
        End With

        Dim ExIOUserBitThresh As New UserObject("EXIO_USER_BIT_THRESH", UserObject.UserObjectType.OneDValue, False)
        With ExIOUserBitThresh
            .Add(ExIOUserBitThreshParam)
        End With

        Dim SwitchMaskInvert As New UserObject("Switch Mask Invert", UserObject.UserObjectType.OneDValue, False)
        With SwitchMaskInvert
            .Add(SwitchMaskInvertParam)
        End With

        Dim ExIOUserBitAddr As New UserObject("EXIO_USER_BIT_ADDR", UserObject.UserObjectType.OneDValue, False)
        With ExIOUserBitAddr
            .Add(ExIOUserBitAddrParam)
        End With

        Dim LCSwitchMask As New UserObject("LC Switch Mask", UserObject.UserObjectType.OneDValue, False)
        With LCSwitchMask
            .Add(LCSwitchMaskParam)
        End With

        Dim FSSwitchMask As New UserObject("FS Switch Mask", UserObject.UserObjectType.OneDValue, False)
        With FSSwitchMask
            .Add(FSSwitchMaskParam)
        End With

        Dim ALSSwitchMask As New UserObject("ALS Switch Mask", UserObject.UserObjectType.OneDValue, False)
        With ALSSwitchMask
            .Add(ALSSwitchMaskParam)
        End With

        Dim ClutchSwitchMask As New UserObject("Clutch Switch Mask", UserObject.UserObjectType.OneDValue, False)
        With ClutchSwitchMask
            .Add(ClutchSwitchMaskParam)
        End With

        Dim MapSwitchMask As New UserObject("Map Switch Mask", UserObject.UserObjectType.OneDValue, False)
        With MapSwitchMask
            .Add(MapSwitchMaskParam)
        End With

        Dim LCEnrichmentTable As New UserObject("LC Enrichment Table", UserObject.UserObjectType.TwoDArray, False)
        With LCEnrichmentTable
            .Add(LCEnrichmentParam)
        End With

        Dim LCFuelCutPercent As New UserObject("LC Fuel Cut Percent", UserObject.UserObjectType.TwoDArray, False)
        With LCFuelCutPercent
            .Add(LCFuelCutParam)
        End With

        Dim LCLateSparkPercent As New UserObject("LC Late Spark Percent", UserObject.UserObjectType.TwoDArray, False)
        With LCLateSparkPercent
            .Add(LCLateSparkParam)
        End With

        Dim TCRPM As New UserObject("TC RPM", UserObject.UserObjectType.TwoDArray, False)
        With TCRPM
            .Add(TCRPMParam)
        End With

        Dim TCFuelEnrich As New UserObject("TC Fuel Enrich", UserObject.UserObjectType.TwoDArray, False)
        With TCFuelEnrich
            .Add(TCFuelEnrichParam)
        End With

        Dim TCFuelCutPercent As New UserObject("TC Fuel Cut Percent", UserObject.UserObjectType.TwoDArray, False)
        With TCFuelCutPercent
            .Add(TCFuelCutParam)
        End With

        Dim TCLateSpark As New UserObject("TC Late Spark %", UserObject.UserObjectType.TwoDArray, False)
        With TCLateSpark
            .Add(TCLateSparkParam)
        End With

        Dim FSRPM As New UserObject("FS RPM", UserObject.UserObjectType.TwoDArray, False)
        With FSRPM
            .Add(FFSRPMParam)
        End With

        Dim ALSFuelCut As New UserObject("ALS Fuel Cut %", UserObject.UserObjectType.ThreeDMap, False)
        With ALSFuelCut
            .Add(ALSFuelCutParam)
            .Add(ALSEngSpeedAxis)
            .Add(ALSThrottleAxis)
        End With

        Dim ALSLateSpark As New UserObject("ALS Late Spark %", UserObject.UserObjectType.ThreeDMap, False)
        With ALSLateSpark
            .Add(ALSLateSparkParam)
            .Add(ALSEngSpeedAxis)
            .Add(ALSThrottleAxis)
        End With

        Dim ALSRetard As New UserObject("ALS Ignition Retard Angle", UserObject.UserObjectType.TwoDArray, False)
        With ALSRetard
            .Add(ALSRetardParam)
        End With

        Dim ALSEnrichment As New UserObject("ALS Enrichment Table", UserObject.UserObjectType.TwoDArray, False)
        With ALSEnrichment
            .Add(ALSEnrichmentParam)
        End With

        ' This is added outside any MotorSport check, so the vehicle speed fuel cut entry shows
        ' under Limits in standard builds too, after Boost Limit.
        With LIMITS
            .Add(VehicleSpeedFuelCutRPM)
        End With

        ' VSArmThreshold appears only in this group, while VSTCThreshold is listed under Traction
        ' Control.
        Dim LaunchControl As New TreeObject("Launch Control")
        With LaunchControl
            .Add(LCBoostTarget)
            .Add(LCEnrichmentTable)
            .Add(LCFuelCutPercent)
            .Add(LCLateSparkPercent)
            .Add(LCRetardUnder)
            .Add(LCRetardOver)
            .Add(LCMinEngSpd)
            .Add(LCMaxEngSpd)
            .Add(PcMinMaxLCEngSpd)
            .Add(VSArmThreshold)
            .Add(LCSwitchMask)
        End With

        Dim AntiLag As New TreeObject("Anti Lag")
        With AntiLag
            .Add(ALSFuelCut)
            .Add(ALSLateSpark)
            .Add(ALSRetard)
            .Add(ALSEnrichment)
            .Add(ALSICVOverride)
            .Add(ALSSwitchMask)
        End With

        Dim FlatShift As New TreeObject("Flat Shift")
        With FlatShift
            .Add(FSRetardUnder)
            .Add(FSRetardOver)
            .Add(FSRPM)
            .Add(FSSwitchMask)
            .Add(ClutchSwitchMask)
        End With

        Dim TractionControl As New TreeObject("Traction Control")
        With TractionControl
            .Add(TCRetardUnder)
            .Add(TCRetardOver)
            .Add(TCFSBoostDelta)
            .Add(TCRPM)
            .Add(TCFuelEnrich)
            .Add(TCFuelCutPercent)
            .Add(TCLateSpark)
            .Add(VSTCThreshold)
        End With

        Dim switchMaskFolder As New TreeObject("Switch Mask")
        With switchMaskFolder
            ' Each switch mask here is the same UserObject already listed in its feature group.
            .Add(LCSwitchMask)
            .Add(FSSwitchMask)
            .Add(ALSSwitchMask)
            .Add(ClutchSwitchMask)
            ' Switch Mask Invert is listed only in this folder, not in any feature group.
            .Add(SwitchMaskInvert)
        End With

        Dim cyl1KnockCount As New UserObject("Knock Count Cyl 1", UserObject.UserObjectType.LogParam, False)
        cyl1KnockCount.Add(KnockCount1)
        Dim cyl2KnockCount As New UserObject("Knock Count Cyl 2", UserObject.UserObjectType.LogParam, False)
        cyl2KnockCount.Add(KnockCount2)
        Dim cyl3KnockCount As New UserObject("Knock Count Cyl 3", UserObject.UserObjectType.LogParam, False)
        cyl3KnockCount.Add(KnockCount3)
        Dim cyl4KnockCount As New UserObject("Knock Count Cyl 4", UserObject.UserObjectType.LogParam, False)
        cyl4KnockCount.Add(KnockCount4)

        Dim LateSparkAngleLog As New UserObject("Late Spark Angle", UserObject.UserObjectType.LogParam, False)
        LateSparkAngleLog.Add(LateSparkAngle)

        Dim LCLateSparkFiringLog As New UserObject("LC Late Spark % Firing", UserObject.UserObjectType.LogParam, False)
        LCLateSparkFiringLog.Add(LCLateSparkFiring)

        Dim LCRotFuelCutLog As New UserObject("LC Rot Fuel Cut %", UserObject.UserObjectType.LogParam, False)
        LCRotFuelCutLog.Add(LCRotFuelCut)

        Dim LCFuelEnrichLog As New UserObject("LC Fuel Enrich", UserObject.UserObjectType.LogParam, False)
        LCFuelEnrichLog.Add(LCFuelEnrich)

        Dim LCCurrentStateLog As New UserObject("LC Current State", UserObject.UserObjectType.LogParam, False)
        LCCurrentStateLog.Add(LCCurrentState)

        Dim LCRPMLookupLog As New UserObject("LC RPM Lookup", UserObject.UserObjectType.LogParam, False)
        LCRPMLookupLog.Add(LCRPMLookup)

        Dim FuelCutTimer As New UserObject("Fuel Cut Timer", UserObject.UserObjectType.LogParam, False)
        FuelCutTimer.Add(FuelCutTimerParam)

        Dim ALSLCFlagsLog As New UserObject("ALS LC Flags", UserObject.UserObjectType.LogParam, False)
        ALSLCFlagsLog.Add(ALSLCFlags)

        Dim ExternalIO_Flags_Inverted As New UserObject("External IO Flags Inverted", UserObject.UserObjectType.LogParam, False)
        ExternalIO_Flags_Inverted.Add(ExIOFlagsInv)

        Dim ExternalIO_Flags As New UserObject("External IO Flags", UserObject.UserObjectType.LogParam, False)
        ExternalIO_Flags.Add(ExIOFlags)

        Dim TC_TimerCount As New UserObject("TC Timer Count", UserObject.UserObjectType.LogParam, False)
        TC_TimerCount.Add(TCTimerCountParam)

        Dim CurrentRPM As New UserObject("LC Centre RPM", UserObject.UserObjectType.LogParam, False)
        CurrentRPM.Add(LCCentreRPM)

        Dim CurrentRPM_FS As New UserObject("FS Centre RPM", UserObject.UserObjectType.LogParam, False)
        CurrentRPM_FS.Add(FFSCentreRPM)

        Dim LCBoostTargetLog As New UserObject("LC Boost Target", UserObject.UserObjectType.LogParam, False)
        LCBoostTargetLog.Add(LCDemandBoostTarget)

        ' The group is filled in three stages: first the standard channels, then the motorsport
        ' channels when MotorSport is set, then the table logger after the With block.
        Dim DataLogger As New TreeObject("Data Logger")
        With DataLogger
            .Add(EngSpd_25)
            .Add(EngSpd_50)
            .Add(LoadDataloggerParameter)
            .Add(ThrottelPositionMonitorDataLoggerParameter)
            .Add(MAPSensor1)
            .Add(WGDC)
            .Add(TrueIgn)
            .Add(InjectorOpenLag)
            .Add(Mafsnsr)
            .Add(MonitorDataloggerParameter)
            .Add(currentAFR)
            .Add(TEMPCORRECTION)
            .Add(LambdaSignalDataloggerParameter)
            .Add(AverageLambdaFuelCorr)
            .Add(FineLearnedFuelCorr)
            .Add(FineLearnedIgnCorr)
            .Add(VSS)
            .Add(CoolantTemperatureMonitorDataLoggerParameter)
            .Add(CoolantTempLUT)
            .Add(MaxLambdaApprox)
            .Add(MinLambdaApprox)
            .Add(CoarseFuelCorr)
            .Add(BarometricPressMonitorDataLoggerParameter)
            .Add(BaroLUTpress)
            .Add(IntakeTemperatureSensor)
            .Add(newKnockCountParam)
            .Add(IAMstep)
            .Add(IAMLog)
            ' Only membership in the logger tree is gated here. The motorsport log Parameters and
            ' UserObjects above exist in every build.
            If ECUHardware.MotorSport Then
                ' Fourteen motorsport channels are appended after IAM, in this order.
                .Add(LateSparkAngleLog)
                .Add(LCLateSparkFiringLog)
                .Add(LCRotFuelCutLog)
                .Add(LCFuelEnrichLog)
                .Add(LCCurrentStateLog)
                .Add(LCRPMLookupLog)
                .Add(FuelCutTimer)
                .Add(TC_TimerCount)
                .Add(CurrentRPM)
                .Add(CurrentRPM_FS)
                .Add(LCBoostTargetLog)
                .Add(ALSLCFlagsLog)
                .Add(ExternalIO_Flags)
                .Add(ExternalIO_Flags_Inverted)
            End If
        End With
        ' This sits outside the With block and after the motorsport channels, so the table logger
        ' is the last logger entry in both builds.
        DataLogger.Add(TableLogger)
        ' TableLogger is added on the line above, before this call, so the group passed to the log
        ' store already holds it.
        ECUHardware.DataLog.LogStore.UISetLogParameterMap(DataLogger)

        ' Setup Menu Tree
        With coll
            ' The order of these Adds is the order of the top-level menu groups.
            .Add(fuel)
            .Add(ignition)
            .Add(boost)
            .Add(TurboDynamics)
            .Add(KNOCKCONTROL)
            .Add(sensors)
            .Add(idle)
            .Add(LIMITS)
            .Add(MaflessOnly)
            .Add(CEL)
            .Add(MapSwitching)
            ' The motorsport groups go between Map Switching and Data Logger. DataLogger is added
            ' after this block either way, so it stays the final item of the returned Collection.
            If ECUHardware.MotorSport Then
                ' Five groups are added here, ending with the Switch Mask folder.
                .Add(LaunchControl)
                .Add(AntiLag)
                .Add(FlatShift)
                .Add(TractionControl)
                .Add(switchMaskFolder)
            End If
            .Add(DataLogger)
        End With

        ' Every item is a TreeObject: 12 without MotorSport and 17 with it.
        ' Microsoft.VisualBasic.Collection indexes from 1, so Fuel is item 1 and Data Logger is
        ' the last item.
        Return coll

    End Function

End Class
