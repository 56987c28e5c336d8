using System;
using System.Collections.Generic;
using System.Linq;

namespace JalriMex
{
    /// <summary>
    /// Real roots of a polynomial whose coefficients are listed from the highest power down.
    /// </summary>
    public static class SolveEquations
    {
        public static List<double> SolvePolynomialEquation(List<double> coefficients)
        {
            double[] ascending = coefficients.SkipWhile(c => c == 0).Reverse().ToArray();
            if (ascending.Length < 2) return new List<double>();
            return MathNet.Numerics.FindRoots.Polynomial(ascending)
                .Where(r => Math.Abs(r.Imaginary) <= 1e-9 * Math.Max(1, r.Magnitude))
                .Select(r => r.Real).OrderBy(r => r).ToList();
        }
    }
}
