using System;

namespace Valnovex.SP3D.Content.Support.Symbols
{
    /// <summary>
    /// Corner and end types of a plate, as the integer codes of the catalog's corner type codelist
    /// (the numbered cases of AddPlate use the same codes).
    /// </summary>
    public static class PlateEndType
    {
        public const int EndNone = 0;
        public const int EndRectangular = 1;
        public const int EndAngledOutside = 2;
        public const int EndAngledInside = 3;
        public const int EndAngledTop = 4;
        public const int EndAngledBottom = 5;
        public const int EndRoundOnCut = 6;
        public const int EndRoundOnRadius = 7;
    }

    /// <summary>Rod end types of a strut.</summary>
    public static class RodEndTypes
    {
        public const int Loop = 2;
        public const int Stud = 3;
        public const int EyeNut = 4;
        public const int BendNut = 5;
    }

    /// <summary>Nut shape types; the shapes AddNut draws are 1 to 3.</summary>
    public static class NutTypes
    {
        public const int None = 0;
        public const int Round = 1;
        public const int Square = 2;
        public const int Hex = 3;
    }

    /// <summary>Directions the last nut of a strut can face.</summary>
    public static class RightNutDirection
    {
        public const int Up = 1;
        public const int Down = 2;
        public const int Front = 3;
        public const int Back = 4;
        public const int Left = 5;
        public const int Right = 6;
    }

    /// <summary>Angle helpers in degrees.</summary>
    public static class Math3d
    {
        public static double Deg(double radians) { return radians * 180.0 / Math.PI; }
        public static double TanDeg(double degrees) { return Math.Tan(degrees * Math.PI / 180.0); }
    }
}
