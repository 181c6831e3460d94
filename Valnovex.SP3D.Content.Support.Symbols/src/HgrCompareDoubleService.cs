/*
 * Tests whether two doubles are equal within an absolute tolerance of 0.00001, with both bounds
 * exclusive.
 */
namespace Valnovex.SP3D.Content.Support.Symbols
{
    public static class HgrCompareDoubleService
    {
        public static bool cmpdbl(double leftvaule, double rightvalue)
        {
            bool ret = true;
            // For 1.0 against 1.000005 this returns true; for 1.0 against 1.00002 it returns
            // false.
            if (leftvaule > rightvalue - 0.00001 && leftvaule < rightvalue + 0.00001)
            {
                ret = true;
            }
            else
            {
                ret = false;
            }

            return ret;
        }
    }
}
