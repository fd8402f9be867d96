/*
 * Defines named negative codes for a position that is before the start, past the end, or unknown.
 */
namespace ADODB
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [TypeLibType((short) 16)]
    [Guid("A56187C5-D690-4037-AE32-A00EDC376AC3")]
    public enum PositionEnum_Param
    {
        // Enums
        adPosBOF = -2,
        adPosEOF = -3,
        adPosUnknown = -1
    }
}
