/*
 * Groups internal compile-time constants: pi fractions, degree-radian factors and an Earth radius.
 */
namespace AreaCalculator {
    public struct ConstantValue {
        internal const double SmallValue = 1e-16;
        internal const double PI = 3.14159265358979324;
        internal const double PI_2 = PI / 2.0;
        internal const double PI_4 = PI / 4.0;
        /// <summary>
        /// Multiplying degrees by it gives radians: 90 * DEG_2_RAD equals PI_2.
        /// </summary>
        internal const double DEG_2_RAD = PI / 180.0;
        internal const double RAD_2_DEG = 180.0 / PI;
        internal const double EARTH_RADIUS = 6371010;
    };
}
