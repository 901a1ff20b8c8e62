/*
 * Standard normal density, distribution function and quantile function, all static. pnorm and
 * pnorm_checked evaluate the distribution function with the same three rational approximations
 * chosen by |x| (up to 0.66291, up to sqrt(32), below 50) and saturate beyond. qnorm starts from a
 * rational guess and, outside its extreme-tail branch, refines it by one Newton step through
 * pnorm_checked and the density. The distribution classes reach these functions through qnorm(p)
 * and qnorm(p, mu, sigma).
 */
using System;
using System.Diagnostics;
namespace Evdavik.Destiny
{
    public static class norm
    {
        // pnorm ___________________________________________
        /***	Translation of the normal cdf [C++/FORTRAN] pnorm(double x) (in R :
         *	    -----				----- ./src/nmath/pnorm.c
         *		Mathlib : A C Library of Special Functions
         *
         *	ALGORITHM	[../Mathlib.c, ../DESCRIPTION.Mathlib]
         *
         *	x = 0.
         *		|x| <= 0.66291
         *		0.66291 < |x| <= sqrt(32)
         *		|x| > sqrt(32)
         */

        /*	constants */
        private const double M_1_SQRT_2PI = 0.398942280401432678;    /* 1 / sqrt(2 * pi) */
        private const double M_SQRT_32 = 5.656854249492380195206754896838;	/* sqrt(32) */
        private const double DBL_EPSILON = 2.2204460492503131E-16;
        /// <summary>
        /// Below this magnitude x² is dropped from the central-range rational function, leaving
        /// only its constant terms.
        /// </summary>
        private const double EpsilonHalbe = DBL_EPSILON / 2;
        /// <summary>
        /// Scale for splitting exp(-x²/2): |x| or x is rounded down to a multiple of 1/1.6 = 0.625
        /// before the exponent is split in two.
        /// </summary>
        private const double SIXTEN = 1.6;

        /// <summary>
        /// Scalar copies of the coefficient arrays below; pnorm_checked uses c0 to c8 and p0 to q4
        /// in inline Horner forms, while pnorm indexes the arrays.
        /// </summary>
        private const double c0 = 0.39894151208813466;
        private const double c1 = 8.883149794388377;
        private const double c2 = 93.50665613217785;
        private const double c3 = 597.2702763948002;
        private const double c4 = 2494.5375852903726;
        private const double c5 = 6848.190450536283;
        private const double c6 = 11602.65143764735;
        private const double c7 = 9842.714838383978;
        private const double c8 = 1.0765576773720192e-08;
        private const double d0 = 22.266688044328117;
        private const double d1 = 235.387901782625;
        private const double d2 = 1519.3775994075547;
        private const double d3 = 6485.558298266761;
        private const double d4 = 18615.571640885097;
        private const double d5 = 34900.95272114598;
        private const double d6 = 38912.00328609327;
        private const double d7 = 19685.429676859992;
        private const double p0 = 0.215898534057957;
        private const double p1 = 0.12740116116024736;
        private const double p2 = 0.022235277870649807;
        private const double p3 = 0.0014216191932278934;
        private const double p4 = 2.9112874951168793e-05;
        private const double p5 = 0.023073441764940174;
        private const double q0 = 1.284260096144911;
        private const double q1 = 0.4682382124808651;
        private const double q2 = 0.06598813786892856;
        private const double q3 = 0.0037823963320275824;
        private const double q4 = 7.297515550839662e-05;
        private const double a0 = 2.2352520354606837;
        private const double a1 = 161.02823106855587;
        private const double a2 = 1067.6894854603709;
        private const double a3 = 18154.98125334356;
        private const double a4 = 0.06568233791820745;
        private const double b0 = 47.202581904688245;
        private const double b1 = 976.0985517377767;
        private const double b2 = 10260.932208618979;
        private const double b3 = 45507.78933502673;

        /* extracted code -- originally with lots of other conditionals : */
        /*	Rational approximation for 0.66291 < |x| <= sqrt(32) */
        private static double[] c = {    0.398941512088134658e0, 8.8831497943837765e0,
                                   93.506656132177855e0, 597.27027639480022e0,
                                   2494.537585290372606e0, 6848.1904505362823e0,
                                   11602.651437647350e0, 9842.7148383839780e0,
                                   1.0765576773720192317e-8 };

        /// <summary>
        /// Denominator coefficients for the middle range, read by both pnorm and pnorm_checked.
        /// </summary>
        private static double[] d = {    22.266688044328115711e0, 235.38790178262499861e0,
                                    1519.3775994075548e0, 6485.558298266760755e0,
                                    18615.571640885098091e0, 34900.952721145977266e0,
                                    38912.003286093271411e0, 19685.429676859990727e0};

        /*	Rational approximation for sqrt(32) < |x| < 50 */
        private static double[] p = {    0.21589853405795699e0, 0.12740116116024736e0,
                                    0.022235277870649807e0, 0.001421619193227893466e0,
                                    2.9112874951168792e-5,  0.02307344176494017303e0};

        private static double[] q = {    1.28426009614491121e0, 0.468238212480865118e0,
                                    0.0659881378689285515e0, 0.00378239633202758244e0,
                                    7.29751555083966205e-5};
        /*	Rational approximation for |x| <= 0.66291 */
        private static double[] a = {   2.2352520354606839287e00, 161.02823106855587881e0,
                                1067.6894854603709582e0, 18154.981253343561249e0,
                                0.065682337918207449113e0 };

        private static double[] b = { 47.20258190468824187e00,  976.09855173777669322e0,
                               10260.932208618978205e0,   45507.789335026729956e0 };
        // End of Declaration of variables

        /* the Normal DichteFunction */
        public static double dnorm(double x)
        {
            // Standard normal density 1/sqrt(2π)·exp(-x²/2); at x = 0 it returns about 0.3989.
            return norm.M_1_SQRT_2PI * Math.Exp(-0.5 * x * x);
        }
        /* the Normal DichteFunction */
        public static double dnorm(double x, double mu, double sigma)
        {
            // A zero or negative sigma yields NaN; otherwise x is standardised and the density
            // divided by sigma so it still integrates to 1.
            if (sigma <= 0)
                return double.NaN;
            else
            {
                x = (x - mu) / sigma;
                return norm.M_1_SQRT_2PI * Math.Exp(-0.5 * x * x) / sigma;
            }
        }

        /* the Normal CDF */
        public static double pnorm(double x)
        {
            // Infinite arguments map directly to 0 or 1; NaN is returned as it is.
            if (double.IsNaN(x))
                return x;
            if (double.IsInfinity(x))
            {
                if (x < 0)
                    return 0;
                else
                    return 1;
            }
            else
            {
                double result, complement, r, z;
                double eps = EpsilonHalbe;
                z = double.MinValue;

                /*	EPS := MACHEP = 0.5 * DBL_EPSILON : for cutting out  x^2  when it does not matter */
                /* R: #define DBL_EPSILON	2.2204460492503131e-16 */

                {
                    /* |x| <= 0.66291 */
                    double xsq;
                    int i;
                    // Central range: the result is 0.5 plus x times a rational function of x²,
                    // evaluated by the loop in Horner form with a[4] as the leading numerator
                    // coefficient.
                    if (Math.Abs(x) <= 0.66291e0)
                    {
                        xsq = 0.0e0;
                        if (Math.Abs(x) > eps) xsq = x * x;
                        double xnum;
                        xnum = a[4] * xsq;
                        double xden;
                        xden = xsq;
                        // After the loop xnum = (((a4·s + a0)·s + a1)·s + a2)·s and xden = (((s +
                        // b0)·s + b1)·s + b2)·s with s = x²; a[3] and b[3] are added below.
                        for (i = 1; i <= 3; ++i)
                        {
                            xnum = (xnum + a[i - 1]) * xsq;
                            xden = (xden + b[i - 1]) * xsq;
                        }
                        result = x * (xnum + a[3]) / (xden + b[3]);
                        r = result;
                        result = 0.5e0 + r;
                        complement = 0.5e0 - r;
                    }
                    /* 0.66291 < |x| <= sqrt(32) */
                    else
                        if (Math.Abs(x) <= M_SQRT_32)
                        {
                            // Middle range: a rational function of |x| gives the tail mass divided
                            // by exp(-x²/2), so after the multiplication below result is the lower
                            // tail at -|x|.
                            double xabs = Math.Abs(x);
                            double xden;
                            double xnum;
                            xnum = c[8] * xabs;
                            xden = xabs;
                            for (i = 1; i <= 7; ++i)
                            {
                                xnum = (xnum + c[i - 1]) * xabs;
                                xden = (xden + d[i - 1]) * xabs;
                            }
                            result = (xnum + c[7]) / (xden + d[7]);
                            // For |x| = 1, xsq = floor(1.6)/1.6 = 0.625, halfSquare = 0.1953 and
                            // xabs2/2 = 0.375·1.625/2 = 0.3047; the two exponents add back to 0.5
                            // = x²/2, so the product equals exp(-x²/2).
                            xsq = Math.Floor(xabs * SIXTEN) / SIXTEN;
                            double halfSquare;
                            double xabs2; // von __|x|-xsq| entstanden, da die ABS Funktion da doppelt
                            xabs2 = Math.Abs((xabs - xsq) * (xabs + xsq));
                            halfSquare = xsq * xsq * 0.5;
                            result = Math.Exp(-halfSquare) * Math.Exp(-xabs2 * 0.5) * result;
                            complement = 1 - result;
                            // For positive x the lower tail at -|x| equals the upper tail at x, so
                            // result and complement swap to give the lower tail at x.
                            if (x > 0)
                            {
                                r = result;
                                result = complement;
                                complement = r;
                            }
                        }
                    /* sqrt(32) < |x| < 50 */
                        else
                            if (Math.Abs(x) < 50)
                            {
                                result = 0.0e0;
                                double xden;
                                double xnum;
                                // Far tail: the rational function runs in 1/x², and (1/sqrt(2π)
                                // minus that) divided by |x| approximates the tail mass over
                                // exp(-x²/2), as in a Mills-ratio expansion.
                                xsq = 1 / (x * x);
                                xnum = p[5] * xsq;
                                xden = xsq;
                                for (i = 1; i <= 4; ++i)
                                {
                                    xnum = (xnum + p[i - 1]) * xsq;
                                    xden = (xden + q[i - 1]) * xsq;
                                }
                                result = xsq * (xnum + p[4]) / (xden + q[4]);
                                result = (M_1_SQRT_2PI - result) / Math.Abs(x);
                                // Here the signed x is rounded down, so for negative x xsq lies
                                // further from zero, yet xsq² + (x - xsq)(x + xsq) is still x²,
                                // keeping the split exact.
                                xsq = Math.Floor(x * SIXTEN) / SIXTEN;
                                double halfSquare;
                                double xabs2;
                                xabs2 = (x - xsq) * (x + xsq);
                                halfSquare = xsq * xsq * 0.5;
                                result = Math.Exp(-halfSquare) * Math.Exp(-xabs2 * 0.5) * result;
                                complement = 1 - result;
                                if (x > 0)
                                {
                                    r = result;
                                    result = complement;
                                    complement = r;
                                }
                            }
                            else
                            {    /* |x| >= 50 */
                                // From |x| = 50 the tail mass is far below the smallest double, so
                                // the result saturates to 0 or 1.
                                if (x > 0)
                                {
                                    result = 1;
                                    complement = 0;
                                }
                                else
                                {
                                    result = 0;
                                    complement = 1;
                                }
                            }
                }

                if(result<z) result = 0;    /* round off protection */
                if(complement<z)	complement = 0;    /* round off protection */
                // Only the lower-tail probability is returned; complement is discarded.
                return result; 
            }//End of Check

        }/* End of ONormal CDF */
        /* the Normal CDF */
        public static double pnorm(double x, double mu, double sigma)
        {
            // A negative sigma gives NaN; sigma 0 hands pnorm ±infinity, giving 0 or 1, or 0/0 =
            // NaN when x equals mu, which pnorm returns as is.
            if (sigma < 0)
            {
                return double.NaN;
            }
            else
                return pnorm((x - mu) / sigma);
        }
        /* the Normal CDF */
        public static double pnorm_checked(double x)
        {
            // Same algorithm as pnorm written as inline Horner polynomials; infinite input trips a
            // debug assertion first, NaN is returned as it is.
            if (double.IsNaN(x))
                return x;
            if (double.IsInfinity(x))
            {
                // Infinite input fails this assertion in debug builds before the saturated value
                // is returned.
                Debug.Assert(false);
                if (x < 0)
                    return 0;
                else
                    return 1;
            }
            else
            {
                /* the body */

                /* this just copies the C Code, but can be real short */
                double res;
                double zBetrag;
                double absDifferenz;
                double halfSquare;


                zBetrag = Math.Abs(x);
                if (zBetrag <= 0.66291)
                {
                    // Same central-range function as pnorm written out in Horner form; at or below
                    // EpsilonHalbe the x² terms are dropped and only the slope a[3]/b[3] ≈ 0.399,
                    // the density at 0, remains.
                    if (zBetrag > EpsilonHalbe)
                    {
                        double xsq;
                        double xnum;
                        xsq = x * x;
                        xnum = (((a[4] * xsq + a[0]) * xsq + a[1]) * xsq + a[2]) * xsq + a[3];
                        double xden;
                        xden = (((xsq + b[0]) * xsq + b[1]) * xsq + b[2]) * xsq + b[3];
                        return x * xnum / xden + .5;
                    }
                    else
                    {
                        return x * a[3] / b[3] + 0.5;
                    }
                }

                /* 0.66291 < |x| <= sqrt(32) = 5.656 */
                if (zBetrag <= M_SQRT_32)
                {
                    double xsq;
                    double xnum;
                    double xden;
                    xsq = Math.Floor(zBetrag * SIXTEN) / SIXTEN;
                    xnum = (((((((c8 * zBetrag + c0) * zBetrag + c1) * zBetrag + c2) * zBetrag + c3) * zBetrag + c4) * zBetrag + c5) * zBetrag + c6) * zBetrag + c7;
                    xden = ((((((((zBetrag + d[0]) * zBetrag + d[1]) * zBetrag + d[2]) * zBetrag + d[3]) * zBetrag + d[4]) * zBetrag + d[5]) * zBetrag + d[6]) * zBetrag + d[7]);
                    halfSquare = xsq * xsq * 0.5;
                    // Splits exp(-x²/2) as in pnorm; absDifferenz is already negated and halved,
                    // so Math.Exp takes it without a minus sign.
                    absDifferenz = (xsq - zBetrag) * (zBetrag + xsq) * 0.5;
                    // res is the lower tail at -|x|; for positive x it is the upper-tail mass and
                    // is subtracted from 1.
                    res = Math.Exp(-halfSquare) * Math.Exp(absDifferenz) * xnum / xden;
                    if (x > 0)
                        return 1 - res;
                    else
                        return res;
                }//END IF

                /* else  |x| > sqrt(32) */
                double tail;
                // Far-tail branch matching pnorm's: below |x| = 50 the Mills-ratio form is used,
                // beyond it the result saturates.
                if (zBetrag < 50)
                {
                    tail = 0.0e0;
                    double xsq;
                    double xnum;
                    double xden;
                    xsq = 1.0 / (x * x);
                    xnum = ((((p5 * xsq + p0) * xsq + p1) * xsq + p2) * xsq + p3) * xsq + p4;
                    xden = ((((xsq + q0) * xsq + q1) * xsq + q2) * xsq + q3) * xsq + q4;
                    tail = xsq * xnum / xden;
                    tail = (M_1_SQRT_2PI - tail) / zBetrag;
                    xsq = Math.Floor(x * SIXTEN) / SIXTEN;
                    absDifferenz = (x - xsq) * (x + xsq);
                    halfSquare = xsq * xsq * 0.5;
                    tail = Math.Exp(-halfSquare) * Math.Exp(-absDifferenz * 0.5) * tail;
                    if (x > 0)
                        return 1 - tail;
                    else
                        return tail;
                }
                //  |x| > 50
                if (x > 0)
                    return 1;
                else
                    return 0;
            }//End of Check
        }
        /* the Normal CDF */
        public static double pnorm_checked(double x, double mu, double sigma)
        {
            // Sigma 0 yields an infinite argument, which trips the assertion in pnorm_checked, or
            // 0/0 = NaN when x equals mu; a negative sigma mirrors the argument and returns the
            // upper tail.
            return pnorm_checked((x - mu) / sigma);
        }
        /* QNorm */
        public static double qnorm(double p)
        {
            // For p = 0.5 the guess is q·(...) = 0 and the Newton step leaves it at 0, because
            // pnorm_checked(0) is exactly 0.5.
            double x;
            /* initial guess */
            double q = p - 0.5;
            double r;
            // Central region 0.08 ≤ p ≤ 0.92: a rational function in r = q² gives the first guess.
            if (Math.Abs(q) <= 0.42)
            {
                r = q * q;
                x=q * (((-25.44106049637 * r + 41.39119773534) * r - 18.61500062529) * r + 2.50662823884) / ((((3.13082909833 * r - 21.06224101826) * r + 23.08336743743) * r + -8.47351093090) * r + 1);
            }
            else
            {
                // Tail region: r becomes the smaller of p and 1-p, so both tails share one formula
                // and the sign is restored from q.
                r = p;
                if (q > 0)
                    r = 1 - p;
                if (r > DBL_EPSILON)
                {
                    r = Math.Sqrt(-Math.Log(r));
                    // Example: p = 0.975 gives r = 0.025, sqrt(-ln r) ≈ 1.9206 and a guess of
                    // about 1.960 before the Newton step.
                    x= (((2.32121276858 * r + 4.85014127135) * r - 2.29796479134) * r - 2.78718931138) /
                          ((1.63706781897 * r + 3.54388924762) * r + 1);
                    if (q < 0)
                        x = -x;
                }
                else if (r > 1e-300)
                {
                    double xden, xnum;
                    // Logarithm of the tail mass r, the smaller of p and 1-p.
                    r = -2 * Math.Log(r);
                    // For tail masses between 1e-300 and DBL_EPSILON an asymptotic expansion in r
                    // = -2 ln(tail) gives x directly, and this branch returns without the Newton
                    // step.
                    xnum = Math.Log(2 * Math.PI * r);
                    xden = xnum / r + (2.0 - xnum) / (r * r) + (-14 + 6 * xnum - xnum * xnum) / (2 * r * r * r);
                    x = Math.Sqrt(r * (1 - xden));
                    if (q < 0) x = -x;
                    return x;
                }
                else
                {
                    // Tail masses at or below 1e-300, including p of exactly 0 or 1, map to
                    // negative or positive infinity; p outside [0, 1] lands here too, and NaN
                    // fails every comparison and returns positive infinity.
                    if (q < 0)
                        return double.NegativeInfinity;
                    return double.PositiveInfinity;
                }
            }

            /* one Newton step with the normal cdf refines the initial guess */
            return x - (pnorm_checked(x) - p) / (M_1_SQRT_2PI * Math.Exp(-0.5 * x * x));
        }/* end of QNorm */

        /* QNormal*/
        public static double qnorm(double p, double mu, double sigma)
        {
            // Shifts and scales the standard quantile, so mu 10, sigma 2 and p 0.975 give about
            // 13.92; a negative sigma mirrors the quantile.
            return mu + sigma * qnorm(p);
        }
    }
}
