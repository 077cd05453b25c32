''' <summary>
''' Values run from 2 to 20 in steps of two, each equal to the number after _X; a zeroed value
''' matches no member.
''' </summary>
Public Enum Re_Search_Unfound_Controller_Time As Integer
  MainScreenRefreashTime_X2 = 2
  MainScreenRefreashTime_X4 = 4
  MainScreenRefreashTime_X6 = 6
  MainScreenRefreashTime_X8 = 8
  MainScreenRefreashTime_X10 = 10
  MainScreenRefreashTime_X12 = 12
  MainScreenRefreashTime_X14 = 14
  MainScreenRefreashTime_X16 = 16
  MainScreenRefreashTime_X18 = 18
  MainScreenRefreashTime_X20 = 20
End Enum
