''' <summary>
''' Fault table for one ECU layout: three live and three historic fault parameters, each tying
''' positions 0 to 7 of a byte to a fault code and its text.
''' </summary>
Public Class CreateSSMUserObject9296
    Public Function CreateSSMUserObject() As UserObject


        'Live Fault codes
        Dim myParamLive92BA As New SSMErrorParameter(4143, "102F Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        ' The first constructor argument is the address in decimal, and the name repeats it in
        ' hex: 4143 = 0x102F, 4144 = 0x1030, 4145 = 0x1031. Positions 5 and 7 have no entry in
        ' this byte.
        myParamLive92BA.AddErrorField(0, 38, "Torque Control Signal Fault")
        myParamLive92BA.AddErrorField(1, 42, "Idle Switch Fault")
        myParamLive92BA.AddErrorField(2, 43, "Accelerator Pedal Switch Fault")
        myParamLive92BA.AddErrorField(3, 44, "Wastegate Control Solenoid Fault")
        myParamLive92BA.AddErrorField(4, 45, "Pressure Sensor or Pressure Exchange Solenoid Fault")
        myParamLive92BA.AddErrorField(6, 51, "Neutral Position Switch Fault")

        Dim myParamLive92B9 As New SSMErrorParameter(4144, "1030 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        myParamLive92B9.AddErrorField(0, 21, "Engine Coolant Temperature Sensor Fault")
        myParamLive92B9.AddErrorField(1, 22, "Knock Sensor Fault")
        myParamLive92B9.AddErrorField(2, 23, "Mass Air Flow Sensor Fault")
        myParamLive92B9.AddErrorField(3, 24, "Idle Air Valve Control Solenoid Fault")
        myParamLive92B9.AddErrorField(4, 31, "Throttle Position Sensor Fault")
        myParamLive92B9.AddErrorField(5, 32, "Lambda Sensor Fault")
        myParamLive92B9.AddErrorField(6, 33, "Vehicle Speed Sensor Fault")
        myParamLive92B9.AddErrorField(7, 35, "Purge Control Solenoid Valve Fault")

        Dim myParamLive92B8 As New SSMErrorParameter(4145, "1031 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        myParamLive92B8.AddErrorField(0, 11, "Crankshaft Position Sensor Fault")
        myParamLive92B8.AddErrorField(1, 12, "Starter Signal")
        myParamLive92B8.AddErrorField(2, 13, "Camshaft Position Sensor Fault")

        'Historic Fault Codes
        Dim myParamHistoric92BA As New SSMErrorParameter(4953, "1359 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' Each historic parameter at 4953 = 0x1359 onward lists the same positions, codes and
        ' texts as its live counterpart, so change both together or live and stored faults will
        ' read differently.
        myParamHistoric92BA.AddErrorField(0, 38, "Torque Control Signal Fault")
        myParamHistoric92BA.AddErrorField(1, 42, "Idle Switch Fault")
        myParamHistoric92BA.AddErrorField(2, 43, "Accelerator Pedal Switch Fault")
        myParamHistoric92BA.AddErrorField(3, 44, "Wastegate Control Solenoid Fault")
        myParamHistoric92BA.AddErrorField(4, 45, "Pressure Sensor or Pressure Exchange Solenoid Fault")
        myParamHistoric92BA.AddErrorField(6, 51, "Neutral Position Switch Fault")

        Dim myParamHistoric92B9 As New SSMErrorParameter(4954, "135A Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        myParamHistoric92B9.AddErrorField(0, 21, "Engine Coolant Temperature Sensor Fault")
        myParamHistoric92B9.AddErrorField(1, 22, "Knock Sensor Fault")
        myParamHistoric92B9.AddErrorField(2, 23, "Mass Air Flow Sensor Fault")
        myParamHistoric92B9.AddErrorField(3, 24, "Idle Air Valve Control Solenoid Fault")
        myParamHistoric92B9.AddErrorField(4, 31, "Throttle Position Sensor Fault")
        myParamHistoric92B9.AddErrorField(5, 32, "Lambda Sensor Fault")
        myParamHistoric92B9.AddErrorField(6, 33, "Vehicle Speed Sensor Fault")
        myParamHistoric92B9.AddErrorField(7, 35, "Purge Control Solenoid Valve Fault")

        Dim myParamHistoric92B8 As New SSMErrorParameter(4955, "135B Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        myParamHistoric92B8.AddErrorField(0, 11, "Crankshaft Position Sensor Fault")
        myParamHistoric92B8.AddErrorField(1, 12, "Starter Signal")
        myParamHistoric92B8.AddErrorField(2, 13, "Camshaft Position Sensor Fault")

        Dim myUserObject As New UserObject("SSM Error Table", UserObject.UserObjectType.SSMErrorList, True)

        myUserObject.Add(myParamLive92BA) ' 102F - Special case occurred
        myUserObject.Add(myParamLive92B9) ' 1030 - Special case occurred
        myUserObject.Add(myParamLive92B8) ' 1031 - Special case occurred

        myUserObject.Add(myParamHistoric92BA) '1359 - Already occurred
        myUserObject.Add(myParamHistoric92B9) ' 135A - Already occurred
        myUserObject.Add(myParamHistoric92B8) ' 135B - Already occurred

        Return myUserObject

    End Function
End Class
''' <summary>
''' Fault table for the second layout: five live parameters at 2347 to 2351 (0x92B to 0x92F) and
''' five historic ones at 3540 to 3544 (0xDD4 to 0xDD8), plus the immobiliser pair when bImpreza is
''' set.
''' </summary>
Public Class CreateSSMUserObject9798
    ''' <summary>
    ''' bImpreza defaults to True, so a call with no argument includes the immobiliser entries.
    ''' </summary>
    Public Function CreateSSMUserObject(Optional ByVal bImpreza As Boolean = True) As UserObject

        '92B - special case errors
        Dim myParamLive92BA As New SSMErrorParameter(2347, "92B Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        myParamLive92BA.AddErrorField(0, 21, "Engine Coolant Temperature Sensor Fault")
        myParamLive92BA.AddErrorField(1, 22, "Knock Sensor Fault")
        myParamLive92BA.AddErrorField(2, 23, "Mass Air Flow Sensor Fault")
        myParamLive92BA.AddErrorField(3, 24, "Idle Air Valve Control Solenoid Fault")
        myParamLive92BA.AddErrorField(4, 31, "Throttle Position Sensor Fault")
        myParamLive92BA.AddErrorField(5, 32, "Lambda Sensor Fault")
        myParamLive92BA.AddErrorField(6, 33, "Vehicle Speed Sensor Fault")

        '92C - special case errors
        Dim myParamLive9296 As New SSMErrorParameter(2348, "92C Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        myParamLive9296.AddErrorField(0, 11, "Crankshaft Position Sensor Fault")
        myParamLive9296.AddErrorField(1, 12, "Starter Signal Fault")
        myParamLive9296.AddErrorField(2, 13, "Camshaft Position Sensor Fault")
        ' Position 7 here carries code 38, which the other layout keeps in a different byte, so a
        ' code is not tied to one position across layouts.
        myParamLive9296.AddErrorField(7, 38, "Torque Control Signal Fault")

        '92D - special case errors
        Dim myParamLive9296b As New SSMErrorParameter(2349, "92D Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        myParamLive9296b.AddErrorField(0, 81, "ELRALIX Error TBD")
        myParamLive9296b.AddErrorField(1, 82, "ELRALIX Error TBD")
        myParamLive9296b.AddErrorField(2, 83, "ELRALIX Error TBD")
        myParamLive9296b.AddErrorField(3, 44, "Wastegate Control Solenoid Fault")
        myParamLive9296b.AddErrorField(4, 45, "Pressure Sensor or Pressure Exchange Solenoid Fault")
        myParamLive9296b.AddErrorField(6, 51, "Neutral Position Switch Fault")

        '92E - special case errors
        Dim myParamLive9296c As New SSMErrorParameter(2350, "92E Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        myParamLive9296c.AddErrorField(0, 61, "Air Bypass Valve Control Solenoid Fault")
        myParamLive9296c.AddErrorField(1, 62, "Exhaust Valve Negative Pressure Control Solenoid Fault")
        myParamLive9296c.AddErrorField(2, 63, "Unknown Error (Twin Turbo Specific)")
        myParamLive9296c.AddErrorField(3, 64, "Relief? Valve Solenoid Two Fault")
        myParamLive9296c.AddErrorField(4, 65, "Differential Pressure Sensor Fault")
        myParamLive9296c.AddErrorField(5, 66, "Sequential Turbo System Fault")
        myParamLive9296c.AddErrorField(6, 67, "Exhaust Valve Positive Pressure Control Solenoid Fault")
        myParamLive9296c.AddErrorField(7, 68, "Exhaust Valve Control Solenoid Fault")

        '92F special case error
        Dim myParamLive92EE As New SSMErrorParameter(2351, "92F Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
        ' Only position 7 is listed, and the other seven positions of this byte map to nothing.
        myParamLive92EE.AddErrorField(7, 39, "Unknown Fault - please refer to Subaru documentation")

        'DD4 - historic equivalent of 92B
        Dim myParamHistoric92BA As New SSMErrorParameter(3540, "DD4 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        ' Each historic block repeats its live block entry for entry, so edit them in pairs.
        myParamHistoric92BA.AddErrorField(0, 21, "Engine Coolant Temperature Sensor Fault")
        myParamHistoric92BA.AddErrorField(1, 22, "Knock Sensor Fault")
        myParamHistoric92BA.AddErrorField(2, 23, "Mass Air Flow Sensor Fault")
        myParamHistoric92BA.AddErrorField(3, 24, "Idle Air Valve Control Solenoid Fault")
        myParamHistoric92BA.AddErrorField(4, 31, "Throttle Position Sensor Fault")
        myParamHistoric92BA.AddErrorField(5, 32, "Lambda Sensor Fault")
        myParamHistoric92BA.AddErrorField(6, 33, "Vehicle Speed Sensor Fault")

        'DD5 - historic equivalent of 92C
        Dim myParamHistoric9296 As New SSMErrorParameter(3541, "DD5 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        myParamHistoric9296.AddErrorField(0, 11, "Crankshaft Position Sensor Fault")
        myParamHistoric9296.AddErrorField(1, 12, "Starter Signal Fault")
        myParamHistoric9296.AddErrorField(2, 13, "Camshaft Position Sensor Fault")
        myParamHistoric9296.AddErrorField(7, 38, "Torque Control Signal Fault")

        'DD6 - historic equivalent of 92D
        Dim myParamHistoric9296b As New SSMErrorParameter(3542, "DD6 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        myParamHistoric9296b.AddErrorField(0, 81, "ELRALIX Error TBD")
        myParamHistoric9296b.AddErrorField(1, 82, "ELRALIX Error TBD")
        myParamHistoric9296b.AddErrorField(2, 83, "ELRALIX Error TBD")
        myParamHistoric9296b.AddErrorField(3, 44, "Wastegate Control Solenoid Fault")
        myParamHistoric9296b.AddErrorField(4, 45, "Pressure Sensor or Pressure Exchange Solenoid Fault")
        myParamHistoric9296b.AddErrorField(6, 51, "Neutral Position Switch Fault")

        'DD7 - historic equivalent of 92E
        Dim myParamHistoric9296c As New SSMErrorParameter(3543, "DD7 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        myParamHistoric9296c.AddErrorField(0, 61, "Air Bypass Valve Control Solenoid Fault")
        myParamHistoric9296c.AddErrorField(1, 62, "Exhaust Valve Negative Pressure Control Solenoid Fault")
        myParamHistoric9296c.AddErrorField(2, 63, "Unknown Error (Twin Turbo Specific)")
        myParamHistoric9296c.AddErrorField(3, 64, "Relief? Valve Solenoid Two Fault")
        myParamHistoric9296c.AddErrorField(4, 65, "Differential Pressure Sensor Fault")
        myParamHistoric9296c.AddErrorField(5, 66, "Sequential Turbo System Fault")
        myParamHistoric9296c.AddErrorField(6, 67, "Exhaust Valve Positive Pressure Control Solenoid Fault")
        myParamHistoric9296c.AddErrorField(7, 68, "Exhaust Valve Control Solenoid Fault")

        'DD8 - historic equivalent of 92F
        Dim myParamHistoric92EE As New SSMErrorParameter(3544, "DD8 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitHistoric)
        myParamHistoric92EE.AddErrorField(7, 39, "Unknown Fault - please refer to Subaru documentation")

        Dim myUserObject As New UserObject("SSM Error Table", UserObject.UserObjectType.SSMErrorList, True)

        'Live Fault codes. Order is yellow:red:white = 1:2:3 when using a DIY-ECU2
        myUserObject.Add(myParamLive92BA)
        myUserObject.Add(myParamLive9296)
        myUserObject.Add(myParamLive9296b)

        'My testing shows that the order is actually yellow:red:white::3:2:1 when using Tech Mate, but I cant verify with a DIY ECU.
        myUserObject.Add(myParamLive9296c)
        myUserObject.Add(myParamLive92EE)

        'historic Errors like this were never shown in the tech mate
        myUserObject.Add(myParamHistoric92BA)
        myUserObject.Add(myParamHistoric9296)
        myUserObject.Add(myParamHistoric9296b)
        myUserObject.Add(myParamHistoric9296c)
        myUserObject.Add(myParamHistoric92EE)
        If bImpreza Then
            'imobiliser error for the impreza, no idea what it is
            Dim myParamLiveImob_WRX As New SSMErrorParameter(2352, "930 Errors", "F0", SSMErrorParameter.SSMErrorPersistence.ErrorBitLive)
            ' All eight positions map to the same code, &H35 (53 in the decimal numbering used by
            ' the other entries), so any set position in this byte reports the one immobiliser
            ' fault.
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
            ' Same eight-position mapping as the live 0x930 entry, here at 3545 = 0xDD9.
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


        Return myUserObject

    End Function
End Class
