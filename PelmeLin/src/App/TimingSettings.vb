' Shared timing parameters: start year, month and second, interval, jitter, drift, a tick count
' and two flags, all zero until assigned.
Option Strict Off
Option Explicit On

Namespace App
Module TimingSettings

    Public TimingStartYear As Short
    Public TimingStartMonth As Short
    Public TimingStartSecond As Single
    Public TimingIntervalSeconds As Single
    Public TimingJitter As Single
    Public TimingDrift As Single
    Public TimingTicks As Long
    Public TimingFlagA As Short
    Public TimingFlagB As Short

End Module
End Namespace
