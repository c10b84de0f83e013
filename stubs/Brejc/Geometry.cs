// Stand-in for Brejc.Geometry: the generic 2D/3D points and the degree/radian helpers that
// 007_ReliefShading and 004_Zennoza use.
using System;

namespace Brejc.Geometry
{
    public class Point2<T>
    {
        public Point2(T x, T y) { X = x; Y = y; }

        public T X { get; }
        public T Y { get; }
    }

    public class Point3<T>
    {
        public Point3(T x, T y, T z) { X = x; Y = y; Z = z; }

        public T X { get; }
        public T Y { get; }
        public T Z { get; }
    }

    public static class GeometryUtils
    {
        public static double Deg2Rad(double degrees) => degrees * Math.PI / 180.0;

        public static double Rad2Deg(double radians) => radians * 180.0 / Math.PI;
    }
}
