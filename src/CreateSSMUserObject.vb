''' <summary>
''' Builds the error table for two ECU groups as a single UserObject of type SSMErrorList. Each
''' class creates SSMErrorParameter objects, each with a number, a hex label, "F0" and either live
''' or historic persistence. Each parameter is filled with AddErrorField entries, which take an
''' index, a code and a description. The parameters are then added to the UserObject, all live ones
''' before the historic ones. Every live parameter has a historic partner with an identical entry
''' list, so any edit to one list must be repeated in its partner. CreateSSMUserObject9798 can also
''' append an extra live/historic pair, which it does when bImpreza is True, the default.
''' </summary>
Public Class CreateSSMUserObject9296
    Public Function CreateSSMUserObject() As UserObject


        'Live Fault codes
        Dim myParamLive102F As New SSMErrorParameter(4143, "102F Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        ' The constructor's first argument is the label's hex value written in decimal: 4143 =
        ' &H102F. Indexes 5 and 7 are not used here, so this parameter carries six entries, not
        ' eight.
        myParamLive102F.AddErrorField(0, 38, "Torque Control Signal Fault")
        myParamLive102F.AddErrorField(1, 42, "Idle Switch Fault")
        myParamLive102F.AddErrorField(2, 43, "Accelerator Pedal Switch Fault")
        myParamLive102F.AddErrorField(3, 44, "Wastegate Control Solenoid Fault")
        myParamLive102F.AddErrorField(4, 45, "Pressure Sensor or Pressure Exchange Solenoid Fault")
        myParamLive102F.AddErrorField(6, 51, "Neutral Position Switch Fault")

        ' 4144 = &H1030. This parameter uses all eight indexes, 0 to 7, each with a different
        ' code.
        Dim myParamLive1030 As New SSMErrorParameter(4144, "1030 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        myParamLive1030.AddErrorField(0, 21, "Engine Coolant Temperature Sensor Fault")
        myParamLive1030.AddErrorField(1, 22, "Knock Sensor Fault")
        myParamLive1030.AddErrorField(2, 23, "Mass Air Flow Sensor Fault")
        myParamLive1030.AddErrorField(3, 24, "Idle Air Valve Control Solenoid Fault")
        myParamLive1030.AddErrorField(4, 31, "Throttle Position Sensor Fault")
        myParamLive1030.AddErrorField(5, 32, "Lambda Sensor Fault")
        myParamLive1030.AddErrorField(6, 33, "Vehicle Speed Sensor Fault")
        myParamLive1030.AddErrorField(7, 35, "Purge Control Solenoid Valve Fault")

        ' 4145 = &H1031. Only indexes 0 to 2 are filled, with codes 11 to 13.
        Dim myParamLive1031 As New SSMErrorParameter(4145, "1031 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        myParamLive1031.AddErrorField(0, 11, "Crankshaft Position Sensor Fault")
        myParamLive1031.AddErrorField(1, 12, "Starter Signal")
        myParamLive1031.AddErrorField(2, 13, "Camshaft Position Sensor Fault")

        'Historic Fault Codes
        Dim myParamHistoric1359 As New SSMErrorParameter(4953, "1359 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' 4953 = &H1359, which is the live number plus 810. The six entries must match
        ' myParamLive102F exactly, including the gaps at indexes 5 and 7.
        myParamHistoric1359.AddErrorField(0, 38, "Torque Control Signal Fault")
        myParamHistoric1359.AddErrorField(1, 42, "Idle Switch Fault")
        myParamHistoric1359.AddErrorField(2, 43, "Accelerator Pedal Switch Fault")
        myParamHistoric1359.AddErrorField(3, 44, "Wastegate Control Solenoid Fault")
        myParamHistoric1359.AddErrorField(4, 45, "Pressure Sensor or Pressure Exchange Solenoid Fault")
        myParamHistoric1359.AddErrorField(6, 51, "Neutral Position Switch Fault")

        Dim myParamHistoric135A As New SSMErrorParameter(4954, "135A Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' 4954 = &H135A. The entries must stay identical to myParamLive1030.
        myParamHistoric135A.AddErrorField(0, 21, "Engine Coolant Temperature Sensor Fault")
        myParamHistoric135A.AddErrorField(1, 22, "Knock Sensor Fault")
        myParamHistoric135A.AddErrorField(2, 23, "Mass Air Flow Sensor Fault")
        myParamHistoric135A.AddErrorField(3, 24, "Idle Air Valve Control Solenoid Fault")
        myParamHistoric135A.AddErrorField(4, 31, "Throttle Position Sensor Fault")
        myParamHistoric135A.AddErrorField(5, 32, "Lambda Sensor Fault")
        myParamHistoric135A.AddErrorField(6, 33, "Vehicle Speed Sensor Fault")
        myParamHistoric135A.AddErrorField(7, 35, "Purge Control Solenoid Valve Fault")

        Dim myParamHistoric135B As New SSMErrorParameter(4955, "135B Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' 4955 = &H135B. The entries must stay identical to myParamLive1031.
        myParamHistoric135B.AddErrorField(0, 11, "Crankshaft Position Sensor Fault")
        myParamHistoric135B.AddErrorField(1, 12, "Starter Signal")
        myParamHistoric135B.AddErrorField(2, 13, "Camshaft Position Sensor Fault")

        ' The UserObject is created only after every parameter is fully populated, so each one is
        ' complete when it is passed to Add.
        Dim myUserObject As New UserObject("SSM Error Table", UserObject.UserObjectType.SSMErrorList, True)

        ' The three live parameters are added in ascending number order: 4143, 4144, 4145.
        myUserObject.Add(myParamLive102F) ' 102F - Special case occurred
        myUserObject.Add(myParamLive1030) ' 1030 - Special case occurred
        myUserObject.Add(myParamLive1031) ' 1031 - Special case occurred

        ' The historic parameters follow in the same order as their live partners, so the nth
        ' historic entry pairs with the nth live one.
        myUserObject.Add(myParamHistoric1359) '1359 - Already occurred
        myUserObject.Add(myParamHistoric135A) ' 135A - Already occurred
        myUserObject.Add(myParamHistoric135B) ' 135B - Already occurred

        ' A new UserObject is built on every call and nothing is cached, so callers may change the
        ' result without affecting other callers.
        Return myUserObject

    End Function
End Class
Public Class CreateSSMUserObject9798
    ''' <summary>
    ''' Because bImpreza is optional and defaults to True, a call without arguments also gets the
    ''' extra 930/DD9 pair appended at the end.
    ''' </summary>
    Public Function CreateSSMUserObject(Optional ByVal bImpreza As Boolean = True) As UserObject

        '92B - special case errors
        Dim myParamLive92B As New SSMErrorParameter(2347, "92B Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        ' 2347 = &H92B. This uses the same seven descriptions as 1030 in CreateSSMUserObject9296,
        ' but index 7 (code 35) is absent.
        myParamLive92B.AddErrorField(0, 21, "Engine Coolant Temperature Sensor Fault")
        myParamLive92B.AddErrorField(1, 22, "Knock Sensor Fault")
        myParamLive92B.AddErrorField(2, 23, "Mass Air Flow Sensor Fault")
        myParamLive92B.AddErrorField(3, 24, "Idle Air Valve Control Solenoid Fault")
        myParamLive92B.AddErrorField(4, 31, "Throttle Position Sensor Fault")
        myParamLive92B.AddErrorField(5, 32, "Lambda Sensor Fault")
        myParamLive92B.AddErrorField(6, 33, "Vehicle Speed Sensor Fault")

        '92C - special case errors
        Dim myParamLive92C As New SSMErrorParameter(2348, "92C Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        ' 2348 = &H92C. Code 38 sits at index 7 here, whereas CreateSSMUserObject9296 puts it at
        ' index 0 of 102F.
        myParamLive92C.AddErrorField(0, 11, "Crankshaft Position Sensor Fault")
        myParamLive92C.AddErrorField(1, 12, "Starter Signal Fault")
        myParamLive92C.AddErrorField(2, 13, "Camshaft Position Sensor Fault")
        myParamLive92C.AddErrorField(7, 38, "Torque Control Signal Fault")

        '92D - special case errors
        Dim myParamLive92D As New SSMErrorParameter(2349, "92D Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        ' 2349 = &H92D. Indexes 0 to 2 share one description for codes 81, 82 and 83, so only the
        ' code tells them apart. Index 5 is unused.
        myParamLive92D.AddErrorField(0, 81, "ELRALIX Error TBD")
        myParamLive92D.AddErrorField(1, 82, "ELRALIX Error TBD")
        myParamLive92D.AddErrorField(2, 83, "ELRALIX Error TBD")
        myParamLive92D.AddErrorField(3, 44, "Wastegate Control Solenoid Fault")
        myParamLive92D.AddErrorField(4, 45, "Pressure Sensor or Pressure Exchange Solenoid Fault")
        myParamLive92D.AddErrorField(6, 51, "Neutral Position Switch Fault")

        '92E - special case errors
        Dim myParamLive92E As New SSMErrorParameter(2350, "92E Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        ' 2350 = &H92E. All eight indexes are used, and index n carries code 61 + n (for example,
        ' index 4 carries 65).
        myParamLive92E.AddErrorField(0, 61, "Air Bypass Valve Control Solenoid Fault")
        myParamLive92E.AddErrorField(1, 62, "Exhaust Valve Negative Pressure Control Solenoid Fault")
        myParamLive92E.AddErrorField(2, 63, "Unknown Error (Twin Turbo Specific)")
        myParamLive92E.AddErrorField(3, 64, "Relief? Valve Solenoid Two Fault")
        myParamLive92E.AddErrorField(4, 65, "Differential Pressure Sensor Fault")
        myParamLive92E.AddErrorField(5, 66, "Sequential Turbo System Fault")
        myParamLive92E.AddErrorField(6, 67, "Exhaust Valve Positive Pressure Control Solenoid Fault")
        myParamLive92E.AddErrorField(7, 68, "Exhaust Valve Control Solenoid Fault")

        '92F special case error
        Dim myParamLive92F As New SSMErrorParameter(2351, "92F Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        ' 2351 = &H92F. Only index 7 is filled, so this parameter has a single entry.
        myParamLive92F.AddErrorField(7, 39, "Unknown Fault - please refer to Subaru documentation")

        'DD4 - historic equivalent of 92B
        Dim myParamHistoricDD4 As New SSMErrorParameter(3540, "DD4 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' 3540 = &HDD4. Each historic number here is its live partner plus 1193 (2347 + 1193 =
        ' 3540). The entries must match myParamLive92B.
        myParamHistoricDD4.AddErrorField(0, 21, "Engine Coolant Temperature Sensor Fault")
        myParamHistoricDD4.AddErrorField(1, 22, "Knock Sensor Fault")
        myParamHistoricDD4.AddErrorField(2, 23, "Mass Air Flow Sensor Fault")
        myParamHistoricDD4.AddErrorField(3, 24, "Idle Air Valve Control Solenoid Fault")
        myParamHistoricDD4.AddErrorField(4, 31, "Throttle Position Sensor Fault")
        myParamHistoricDD4.AddErrorField(5, 32, "Lambda Sensor Fault")
        myParamHistoricDD4.AddErrorField(6, 33, "Vehicle Speed Sensor Fault")

        'DD5 - historic equivalent of 92C
        Dim myParamHistoricDD5 As New SSMErrorParameter(3541, "DD5 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' 3541 = &HDD5. The entries must stay identical to myParamLive92C, including code 38 at
        ' index 7.
        myParamHistoricDD5.AddErrorField(0, 11, "Crankshaft Position Sensor Fault")
        myParamHistoricDD5.AddErrorField(1, 12, "Starter Signal Fault")
        myParamHistoricDD5.AddErrorField(2, 13, "Camshaft Position Sensor Fault")
        myParamHistoricDD5.AddErrorField(7, 38, "Torque Control Signal Fault")

        'DD6 - historic equivalent of 92D
        Dim myParamHistoricDD6 As New SSMErrorParameter(3542, "DD6 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' 3542 = &HDD6. This mirrors myParamLive92D, including the three repeated descriptions and
        ' the unused index 5.
        myParamHistoricDD6.AddErrorField(0, 81, "ELRALIX Error TBD")
        myParamHistoricDD6.AddErrorField(1, 82, "ELRALIX Error TBD")
        myParamHistoricDD6.AddErrorField(2, 83, "ELRALIX Error TBD")
        myParamHistoricDD6.AddErrorField(3, 44, "Wastegate Control Solenoid Fault")
        myParamHistoricDD6.AddErrorField(4, 45, "Pressure Sensor or Pressure Exchange Solenoid Fault")
        myParamHistoricDD6.AddErrorField(6, 51, "Neutral Position Switch Fault")

        'DD7 - historic equivalent of 92E
        Dim myParamHistoricDD7 As New SSMErrorParameter(3543, "DD7 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' 3543 = &HDD7. The eight entries must stay identical to myParamLive92E, with code 61 + n
        ' at index n.
        myParamHistoricDD7.AddErrorField(0, 61, "Air Bypass Valve Control Solenoid Fault")
        myParamHistoricDD7.AddErrorField(1, 62, "Exhaust Valve Negative Pressure Control Solenoid Fault")
        myParamHistoricDD7.AddErrorField(2, 63, "Unknown Error (Twin Turbo Specific)")
        myParamHistoricDD7.AddErrorField(3, 64, "Relief? Valve Solenoid Two Fault")
        myParamHistoricDD7.AddErrorField(4, 65, "Differential Pressure Sensor Fault")
        myParamHistoricDD7.AddErrorField(5, 66, "Sequential Turbo System Fault")
        myParamHistoricDD7.AddErrorField(6, 67, "Exhaust Valve Positive Pressure Control Solenoid Fault")
        myParamHistoricDD7.AddErrorField(7, 68, "Exhaust Valve Control Solenoid Fault")

        'DD8 - historic equivalent of 92F
        Dim myParamHistoricDD8 As New SSMErrorParameter(3544, "DD8 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' 3544 = &HDD8. This has a single entry at index 7, as in myParamLive92F.
        myParamHistoricDD8.AddErrorField(7, 39, "Unknown Fault - please refer to Subaru documentation")

        ' This is created with the same arguments as in CreateSSMUserObject9296, so both classes
        ' produce objects with the same name and type.
        Dim myUserObject As New UserObject("SSM Error Table", UserObject.UserObjectType.SSMErrorList, True)

        'Live Fault codes. Order is yellow:red:white = 1:2:3 when using a DIY-ECU2
        myUserObject.Add(myParamLive92B)
        ' Continues the live group in ascending number order: 92B, 92C, then 92D.
        myUserObject.Add(myParamLive92C)
        myUserObject.Add(myParamLive92D)

        'My testing shows that the order is actually yellow:red:white::3:2:1 when using Tech Mate, but I cant verify with a DIY ECU.
        myUserObject.Add(myParamLive92E)
        ' 92F is added last among the fixed live parameters, after 92E.
        myUserObject.Add(myParamLive92F)

        'historic Errors like this were never shown in the tech mate
        myUserObject.Add(myParamHistoricDD4)
        ' The historic parameters DD4 to DD8 follow, in the same order as their live partners 92B
        ' to 92F.
        myUserObject.Add(myParamHistoricDD5)
        myUserObject.Add(myParamHistoricDD6)
        myUserObject.Add(myParamHistoricDD7)
        myUserObject.Add(myParamHistoricDD8)
        ' This block runs after all fixed parameters have been added. When bImpreza is True, the
        ' list therefore ends with live 930 followed by historic DD9, instead of 930 being placed
        ' among the other live parameters.
        If bImpreza Then
            'imobiliser error for the impreza, no idea what it is
            Dim myParamLiveImob_WRX As New SSMErrorParameter(2352, "930 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
            ' 2352 = &H930. All eight indexes carry the same code, &H35 (53 decimal), and the same
            ' text, so an entry at any index reports the same fault.
            myParamLiveImob_WRX.AddErrorField(0, &H35, "Immobiliser System")
            myParamLiveImob_WRX.AddErrorField(1, &H35, "Immobiliser System")
            myParamLiveImob_WRX.AddErrorField(2, &H35, "Immobiliser System")
            myParamLiveImob_WRX.AddErrorField(3, &H35, "Immobiliser System")
            myParamLiveImob_WRX.AddErrorField(4, &H35, "Immobiliser System")
            myParamLiveImob_WRX.AddErrorField(5, &H35, "Immobiliser System")
            myParamLiveImob_WRX.AddErrorField(6, &H35, "Immobiliser System")
            myParamLiveImob_WRX.AddErrorField(7, &H35, "Immobiliser System")

            'Add the historic imobiliser error
            Dim myParamHistoricImob_WRX As New SSMErrorParameter(3545, "DD9 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
            ' 3545 = &HDD9, which is 2352 + 1193, the same offset used by the other historic/live
            ' pairs. The eight identical entries mirror the live 930 parameter.
            myParamHistoricImob_WRX.AddErrorField(0, &H35, "Immobiliser System")
            myParamHistoricImob_WRX.AddErrorField(1, &H35, "Immobiliser System")
            myParamHistoricImob_WRX.AddErrorField(2, &H35, "Immobiliser System")
            myParamHistoricImob_WRX.AddErrorField(3, &H35, "Immobiliser System")
            myParamHistoricImob_WRX.AddErrorField(4, &H35, "Immobiliser System")
            myParamHistoricImob_WRX.AddErrorField(5, &H35, "Immobiliser System")
            myParamHistoricImob_WRX.AddErrorField(6, &H35, "Immobiliser System")
            myParamHistoricImob_WRX.AddErrorField(7, &H35, "Immobiliser System")

            'Since we assume that the Subaru Impreza uses a DA5/6 type ECU but with a different emissions system, we will assume that code 0x35 is an immobiliser error
            'JUST THE IMPREZA because we cant check anything else like the rest of 0x90 series cars
            myUserObject.Add(myParamLiveImob_WRX)
            myUserObject.Add(myParamHistoricImob_WRX)
        End If


        ' When bImpreza is False, the result holds ten parameters; when it is True, it holds
        ' twelve.
        Return myUserObject

    End Function
End Class
