/*
 * Solves sag and tension of a conductor span whose outer and core strands each turn strain into
 * tension through piecewise curves. Each case finds the root of Halb + Hblb - H for one unknown:
 * ea, H or TC. The constructor links one shared Conductor to six case objects derived from
 * AllCalculation, which holds inputs, strain history and catenary results. Each solver runs Newton
 * from seeds placed around sorted region marks, then bisects between recorded residuals of
 * opposite sign. A successful solve turns the reached strains into valAftLoading, which a later
 * case can take through InitBeforeLoadCondition, and DoCalcSagFt turns H into sag.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Linq;

namespace JalriMex
{
    public class CalcHaHbH
    {
        /// <summary>
        /// Static, so every instance and every nested solver writes to the writer passed to the
        /// most recent constructor call. The creep region setup writes to it when a strand's
        /// boundary strain sum comes out negative, so a CalcHaHbH must be constructed before that
        /// solve runs.
        /// </summary>
        private static System.IO.StreamWriter LoggerWriter;
        /// <summary>
        /// One conductor shared by reference with every case object below. Editing its span,
        /// weight, area or strand coefficients changes the input of all six solvers at once.
        /// </summary>
        public CalcHaHbH.Conductor theConductor;
        /// <summary>
        /// Case solvers. Each is wired to theConductor in the constructor and keeps its own strain
        /// history, so strains pass between cases only when a caller hands one case's values to
        /// another's InitBeforeLoadCondition.
        /// </summary>
        public CalcHaHbH.InitialInstallation theInitialInstallCalc;
        public CalcHaHbH.KneePointAfterInitialInstallation theKneePointCalc;
        public CalcHaHbH.WindTAndIceLoadSag theWindandIceLoadSagCalc;
        public CalcHaHbH.TemperatureAtMaxSagCalculation theTempAtMaxSagCalc;
        public CalcHaHbH.SagAtGivenTCalc theSagAtGivenTCalc;
        public CalcHaHbH.NYearCreepCalc theYearCreepCalc;
        /// <summary>
        /// Absolute tolerance on the residual Halb + Hblb - H, shared by every Newton loop and
        /// bisection here. It also sets the dead band in BisectMarkPairs: residuals within plus or
        /// minus this value never enter the bracket.
        /// </summary>
        public static double Convergence = 0.00005;

        public static void PrintLoggin(string message)
        {
            System.Diagnostics.StackTrace stackTrace = new System.Diagnostics.StackTrace(true);
            System.Diagnostics.StackFrame callerFrame = stackTrace.GetFrame(1);
        }

        /// <summary>
        /// The conductor is created first because each case's condVal must point at it before any
        /// Do... method runs; every solver dereferences condVal on its first step.
        /// </summary>
        public CalcHaHbH(System.IO.StreamWriter loggerIn)
        {
            this.theConductor = new CalcHaHbH.Conductor();
            this.theInitialInstallCalc = new CalcHaHbH.InitialInstallation();
            this.theInitialInstallCalc.condVal = this.theConductor;
            this.theKneePointCalc = new CalcHaHbH.KneePointAfterInitialInstallation();
            this.theKneePointCalc.condVal = this.theConductor;
            this.theWindandIceLoadSagCalc = new CalcHaHbH.WindTAndIceLoadSag();
            this.theWindandIceLoadSagCalc.condVal = this.theConductor;
            this.theTempAtMaxSagCalc = new CalcHaHbH.TemperatureAtMaxSagCalculation();
            this.theTempAtMaxSagCalc.condVal = this.theConductor;
            this.theSagAtGivenTCalc = new CalcHaHbH.SagAtGivenTCalc();
            this.theSagAtGivenTCalc.condVal = this.theConductor;
            this.theYearCreepCalc = new CalcHaHbH.NYearCreepCalc();
            this.theYearCreepCalc.condVal = this.theConductor;
            // Assigns the shared static writer, replacing the writer of any earlier instance.
            CalcHaHbH.LoggerWriter = loggerIn;
        }

        /// <summary>
        /// Recomputes eS for the current H and weight w, stores it on the case, and returns the
        /// outer strand's mechanical strain. For the knee-point case it instead derives TC and
        /// returns ea unchanged. HalbCalc and the creep tension method both call it before choosing
        /// a curve piece.
        /// </summary>
        public static double eaCalc(CalcHaHbH.Conductor condVal, double w, CalcHaHbH.AllCalculation baseCalcParamval)
        {
            // X1 is w*S/(2H), half the span in catenary units; H must be nonzero.
            double effectiveDistanceForCalc = w * condVal.Sspan;
            double X1 = effectiveDistanceForCalc / (2 * baseCalcParamval.H);
            // Arc length of a level catenary over the span, (2H/w)*sinh(wS/2H). Example: H 5000, w
            // 1, S 1000 gives 10000*sinh(0.1) ≈ 1001.67 ft.
            double SinhDistLoadRatio = 2 * baseCalcParamval.H / w * Math.Sinh(X1);
            double SinclinationSquare = Math.Pow(condVal.Sinclination, 2);
            double SspanSquare = Math.Pow(condVal.Sspan, 2);
            double DeltaLengthSinhSquare = Math.Pow(SinhDistLoadRatio, 2);
            // Percent by which the inclined arc length sqrt(h^2 + L^2) exceeds the chord sqrt(S^2
            // + h^2). For the example above on a level span, eS ≈ 100*1001.67/1000 - 100 ≈ 0.167.
            baseCalcParamval.eS = 100 * Math.Sqrt(SinclinationSquare + DeltaLengthSinhSquare) / Math.Sqrt(SspanSquare + SinclinationSquare) - 100;
            // Exact type test: only the knee-point case takes this branch. There ea is held at its
            // slack value and temperature is what results.
            if (baseCalcParamval.GetType() == typeof(CalcHaHbH.KneePointAfterInitialInstallation))
            {
                // Solves eS = ea + er + CTE_outer*(TC - TR_RefT) for TC. Example: eS 0.167, er
                // 0.02, ea 0.05, CTE 0.0012, TR_RefT 70 gives TC ≈ 0.097/0.0012 + 70 ≈ 150.8.
                baseCalcParamval.TC = (baseCalcParamval.eS - baseCalcParamval.er - baseCalcParamval.ea) / condVal.outerStrand.CTE + condVal.TR_RefT;
                return baseCalcParamval.ea;
            }
            else
            {
                // Every other case takes TC as input. The thermal strain is stored in eaT so the
                // caller can read it later.
                baseCalcParamval.eaT = condVal.outerStrand.CTE * (baseCalcParamval.TC - condVal.TR_RefT);
                // Mechanical strain is what is left of eS after er and thermal strain. Example: eS
                // 0.167, er 0.02, CTE 0.0012, TC - TR_RefT 50 gives eaT 0.06 and ea 0.087.
                double retEa = baseCalcParamval.eS - baseCalcParamval.er - baseCalcParamval.eaT;
                return retEa;
            }
        }

        /// <summary>
        /// Core counterpart of eaCalc. It uses the same eS and er as the outer strand, so both
        /// strands share the same total elongation and differ only in thermal strain.
        /// </summary>
        public static double ebCalc(CalcHaHbH.Conductor condVal, double w, CalcHaHbH.AllCalculation baseCalcParamval)
        {
            double effectiveDistanceForCalc = w * condVal.Sspan;
            double X1 = effectiveDistanceForCalc / (2 * baseCalcParamval.H);
            double SinhDistLoadRatio = 2 * baseCalcParamval.H / w * Math.Sinh(X1);
            double SinclinationSquare = Math.Pow(condVal.Sinclination, 2);
            double SspanSquare = Math.Pow(condVal.Sspan, 2);
            double DeltaLengthSinhSquare = Math.Pow(SinhDistLoadRatio, 2);
            baseCalcParamval.eS = 100 * Math.Sqrt(SinclinationSquare + DeltaLengthSinhSquare) / Math.Sqrt(SspanSquare + SinclinationSquare) - 100;
            if (baseCalcParamval.GetType() == typeof(CalcHaHbH.KneePointAfterInitialInstallation))
            {
                // Knee case: TC comes from the outer strand's fixed ea, so the core's thermal
                // strain below uses the same temperature the outer strand implies.
                baseCalcParamval.TC = (baseCalcParamval.eS - baseCalcParamval.er - baseCalcParamval.ea) / condVal.outerStrand.CTE + condVal.TR_RefT;
            }
            // Core thermal strain uses the core CTE. For every case, eb is eS - er minus this
            // term.
            baseCalcParamval.ebT = condVal.coreStrand.CTE * (baseCalcParamval.TC - condVal.TR_RefT);
            double retEb = baseCalcParamval.eS - baseCalcParamval.er - baseCalcParamval.ebT;
            return retEb;
        }

        /// <summary>
        /// Outer-strand tension for the current H, TC and er. It gets ea from eaCalc, then picks
        /// one curve piece from ea and the prior history eap/eam. The result is recorded in exactly
        /// one of Ha0, Hae, Hap or Ha5 (the other three are zeroed) and returned.
        /// </summary>
        protected static double HalbCalc(CalcHaHbH.Conductor condVal, double w, CalcHaHbH.AllCalculation baseCalcParamval)
        {
            double retH = 0;
            // At the knee point the outer strand carries nothing. The method returns 0 without
            // touching ea or the Ha fields.
            if (baseCalcParamval.GetType() == typeof(CalcHaHbH.KneePointAfterInitialInstallation))
            {
                return 0;
            }
            else
            {
                baseCalcParamval.ea = CalcHaHbH.eaCalc(condVal, w, baseCalcParamval);
                // Past both 0.5 and the previous maximum eam, a straight line continues the
                // polynomial from ea = 0.5 with value a5 and slope a6, scaled by area. Example: a5
                // 20000, a6 30000, ea 0.6, A 0.5 gives 0.5*(20000 + 3000) = 11500.
                if (baseCalcParamval.ea > 0.5 && baseCalcParamval.ea > baseCalcParamval.valBfLoading.eam)
                {
                    retH = condVal.AConductorArea * (
                                condVal.outerStrand.a5 +
                                   condVal.outerStrand.a6 * (baseCalcParamval.ea - 0.5)
                            );
                    baseCalcParamval.Ha0 = 0;
                    baseCalcParamval.Hae = 0;
                    baseCalcParamval.Hap = 0;
                    baseCalcParamval.Ha5 = retH;
                }
                else if (baseCalcParamval.valBfLoading.eam < baseCalcParamval.ea && baseCalcParamval.ea <= 0.5)
                {
                    retH = condVal.AConductorArea * (
                                condVal.outerStrand.a0 +
                                   condVal.outerStrand.a1 * baseCalcParamval.ea +
                                   condVal.outerStrand.a2 * Math.Pow(baseCalcParamval.ea, 2) +
                                   condVal.outerStrand.a3 * Math.Pow(baseCalcParamval.ea, 3) +
                                   condVal.outerStrand.a4 * Math.Pow(baseCalcParamval.ea, 4)
                                );
                    baseCalcParamval.Ha0 = 0;
                    baseCalcParamval.Hae = 0;
                    baseCalcParamval.Hap = retH;
                    baseCalcParamval.Ha5 = 0;
                }
                else if (baseCalcParamval.ea > baseCalcParamval.valBfLoading.eap && baseCalcParamval.ea <= baseCalcParamval.valBfLoading.eam)
                {
                    retH = condVal.AConductorArea * condVal.outerStrand.EfinalModulusElasticity *
                                    (baseCalcParamval.ea - baseCalcParamval.valBfLoading.eap);
                    baseCalcParamval.Ha0 = 0;
                    baseCalcParamval.Hae = retH;
                    baseCalcParamval.Hap = 0;
                    baseCalcParamval.Ha5 = 0;
                }
                else if (baseCalcParamval.ea <= baseCalcParamval.valBfLoading.eap && retH == 0)
                {
                    retH = 0;
                    baseCalcParamval.Ha0 = retH;
                    baseCalcParamval.Hae = 0;
                    baseCalcParamval.Hap = 0;
                    baseCalcParamval.Ha5 = 0;
                }
                return retH;
            }
        }

        /// <summary>
        /// Core counterpart of HalbCalc, using eb, b0..b6 and ebp/ebm and writing Hb0/Hbe/Hbp/Hb5.
        /// Unlike HalbCalc it also runs for the knee case, where ebCalc first derives TC.
        /// </summary>
        protected static double HblbCalc(CalcHaHbH.Conductor condVal, double w, CalcHaHbH.AllCalculation baseCalcParamval)
        {
            double retH = 0;
            // A core final modulus of 1 or less is treated as no load-bearing core. The method
            // returns 0 and leaves eb and the Hb fields as they were.
            if (condVal.coreStrand.EfinalModulusElasticity <= 1) return retH;
            else
            {
                baseCalcParamval.eb = CalcHaHbH.ebCalc(condVal, w, baseCalcParamval);
                // Same piece order as the outer strand: linear extension past 0.5 and ebm,
                // polynomial on first loading, elastic reload between ebp and ebm, slack at or
                // below ebp.
                if (baseCalcParamval.eb > 0.5 && baseCalcParamval.eb > baseCalcParamval.valBfLoading.ebm)
                {
                    retH = condVal.AConductorArea * (
                                condVal.coreStrand.b5 +
                                   condVal.coreStrand.b6 * (baseCalcParamval.eb - 0.5)
                            );
                    baseCalcParamval.Hb0 = 0;
                    baseCalcParamval.Hbe = 0;
                    baseCalcParamval.Hbp = 0;
                    baseCalcParamval.Hb5 = retH;
                }
                else if (baseCalcParamval.valBfLoading.ebm < baseCalcParamval.eb && baseCalcParamval.eb <= 0.5)
                {
                    retH = condVal.AConductorArea * (
                                condVal.coreStrand.b0 +
                                   condVal.coreStrand.b1 * baseCalcParamval.eb +
                                   condVal.coreStrand.b2 * Math.Pow(baseCalcParamval.eb, 2) +
                                   condVal.coreStrand.b3 * Math.Pow(baseCalcParamval.eb, 3) +
                                   condVal.coreStrand.b4 * Math.Pow(baseCalcParamval.eb, 4)
                                );
                    baseCalcParamval.Hb0 = 0;
                    baseCalcParamval.Hbe = 0;
                    baseCalcParamval.Hbp = retH;
                    baseCalcParamval.Hb5 = 0;
                }
                else if (baseCalcParamval.eb > baseCalcParamval.valBfLoading.ebp && baseCalcParamval.eb <= baseCalcParamval.valBfLoading.ebm)
                {
                    retH = condVal.AConductorArea * condVal.coreStrand.EfinalModulusElasticity *
                            (baseCalcParamval.eb - baseCalcParamval.valBfLoading.ebp);
                    baseCalcParamval.Hb0 = 0;
                    baseCalcParamval.Hbe = retH;
                    baseCalcParamval.Hbp = 0;
                    baseCalcParamval.Hb5 = 0;
                }
                else if (baseCalcParamval.eb <= baseCalcParamval.valBfLoading.ebp && retH == 0)
                {
                    retH = 0;
                    baseCalcParamval.Hb0 = retH;
                    baseCalcParamval.Hbe = 0;
                    baseCalcParamval.Hbp = 0;
                    baseCalcParamval.Hb5 = 0;
                }
                return retH;
            }
        }

        /// <summary>
        /// Turns the solved H and effectiveWeightForCalc into sag in feet and sets TotalTension. On
        /// inclined spans it also fills the low-point and support quantities XL, XR, XM, DL, DR,
        /// TL, TR, XD and hD, which the level-span branch leaves untouched.
        /// </summary>
        public static double DoCalcSagFt(CalcHaHbH.AllCalculation baseCalcParamval)
        {
            if (baseCalcParamval.condVal.Sinclination == 0)
            {
                double overspanPull = 0;

                // Level span: midspan sag is (H/w)*(cosh(wS/2H) - 1). Example: H 5000, w 1, S 1000
                // gives 5000*(cosh 0.1 - 1) ≈ 25.02 ft.
                overspanPull = baseCalcParamval.H / baseCalcParamval.effectiveWeightForCalc *
                                          (Math.Cosh(
                                              baseCalcParamval.effectiveWeightForCalc * baseCalcParamval.condVal.Sspan /
                                              (2 * baseCalcParamval.H)) - 1);
                // Support tension on a level span, H*cosh(wS/2H); it is ≈ 5025.0 for the example
                // above.
                baseCalcParamval.TotalTension = baseCalcParamval.H * Math.Cosh(baseCalcParamval.effectiveWeightForCalc * baseCalcParamval.condVal.Sspan / (2 * baseCalcParamval.H));
                return overspanPull;
            }
            else
            {
                double WWi_distance = baseCalcParamval.effectiveWeightForCalc * baseCalcParamval.condVal.Sspan;
                double X1 = WWi_distance / (2 * baseCalcParamval.H);
                // H_W is the catenary parameter c = H/w, so the curve height above its low point
                // is c*(cosh(x/c) - 1).
                double H_W = baseCalcParamval.H / baseCalcParamval.effectiveWeightForCalc;
                // From h = 2c*sinh(xm/c)*sinh(S/2c), which relates the support height difference
                // to the low point's offset xm from midspan. This line isolates sinh(xm/c).
                double SinHSkipM = baseCalcParamval.condVal.Sinclination / 2 / (H_W * Math.Sinh(X1));
                // xm is the horizontal offset of the catenary's low point from midspan, positive
                // toward the XR side for positive Sinclination.
                double xm = H_W * CalcHaHbH.arsinh(SinHSkipM);

                // XR and XL are horizontal distances from the low point to the two supports; they
                // sum to the span and differ by 2*xm. If xm exceeds half the span, XR is negative
                // and the low point lies outside the span.
                baseCalcParamval.XR = baseCalcParamval.condVal.Sspan / 2.0 - xm;
                baseCalcParamval.XL = baseCalcParamval.condVal.Sspan / 2.0 + xm;
                // XM recovers xm from the two distances.
                baseCalcParamval.XM = (baseCalcParamval.XL - baseCalcParamval.XR) / 2;
                // DR and DL are the heights of the two supports above the low point.
                baseCalcParamval.DR = H_W * (Math.Cosh(baseCalcParamval.XR / H_W) - 1);
                baseCalcParamval.DL = H_W * (Math.Cosh(baseCalcParamval.XL / H_W) - 1);
                // On a catenary, tension at height y above the low point is H + w*y, giving the
                // tension at each support.
                baseCalcParamval.TR = baseCalcParamval.H + baseCalcParamval.effectiveWeightForCalc * baseCalcParamval.DR;
                baseCalcParamval.TL = baseCalcParamval.H + baseCalcParamval.effectiveWeightForCalc * baseCalcParamval.DL;

                // scost2 is sqrt(1 + (h/S)^2), which equals cosh(XD/c) at the point where the
                // curve's slope equals the chord slope h/S.
                double scost2 = Math.Sqrt(Math.Pow(baseCalcParamval.condVal.Sinclination / baseCalcParamval.condVal.Sspan, 2) + 1);
                // XD = c*arsinh(h/S), written with the natural log, is the horizontal distance
                // from the low point to where the tangent is parallel to the chord.
                baseCalcParamval.XD = H_W * Math.Log(baseCalcParamval.condVal.Sinclination / baseCalcParamval.condVal.Sspan + scost2, Math.E);
                // hD is the chord's drop from the XL-side support over the horizontal distance XL
                // - XD.
                baseCalcParamval.hD = baseCalcParamval.condVal.Sinclination / baseCalcParamval.condVal.Sspan * (baseCalcParamval.XL - baseCalcParamval.XD);
                // Sag is the vertical gap between chord and curve at XD: the chord's height there
                // (DL - hD) minus the curve's height c*(scost2 - 1).
                double sagFt = baseCalcParamval.DL - baseCalcParamval.hD - H_W * (scost2 - 1);
                // TotalTension reports the XL-side support tension TL.
                baseCalcParamval.TotalTension = baseCalcParamval.TL;
                return sagFt;
            }
        }

        public static double arsinh(double x)//arsinh(x) = ln(x + sqrt(x^2+1))
        {
            return Math.Log(x + Math.Sqrt(x * x + 1), Math.E);
        }

        public enum CableCondition
        {
            InitialRS = 0, CreepRS = 1, LoadRS = 2
        }
        /// <summary>
        /// One boundary on the solve variable (ea, TC or H) where a strand changes curve piece.
        /// Solvers keep these in a SortedList keyed by MarkValueInt and start Newton runs from the
        /// seeds just below and above each mark.
        /// </summary>
        public class CalculationRegionMark
        {
            /// <summary>
            /// Sort key: MarkValueDbl rounded, after multiplying by 100 for temperature marks.
            /// Marks closer together than the rounding step share one entry.
            /// </summary>
            public long MarkValueInt;
            public double MarkValueDbl;
            public CalcHaHbH.RegionMarkType MarkType;
            public CalcHaHbH.VariableMarkType VarType;
            /// <summary>
            /// Start value for the Newton run on the low side of the mark. HRegionSort sets it
            /// one-third of the way toward the previous mark, or to double.MinValue on the first
            /// mark.
            /// </summary>
            public double RegionLessVarValueSeed;
            /// <summary>
            /// Null until tried; then whether the run from the less-side seed converged.
            /// RegionLessTargetValueReached holds the TargetConvergence it ended with.
            /// </summary>
            public bool? RegionLessCalcResult;
            public double RegionLessTargetValueReached;
            /// <summary>
            /// More-side counterparts: seed one-third of the way toward the next mark
            /// (double.MaxValue on the last), outcome and residual reached.
            /// </summary>
            public double RegionMoreVarValueSeed;
            public bool? RegionMoreCalcResult;
            public double RegionMoreTargetValueReached;
            /// <summary>
            /// Curve pieces in force just below and above the mark for the outer (A) and core (B)
            /// strands. A mark for only one strand gets the other strand's pieces copied by
            /// HRegionSort.
            /// </summary>
            public CalcHaHbH.HaAlgorithmType? HLessAlgoForA;
            public CalcHaHbH.HaAlgorithmType? HMoreAlgoForA;
            public CalcHaHbH.HbAlgorithmType? HLessAlgoForB;
            public CalcHaHbH.HbAlgorithmType? HMoreAlgoForB;
        }
        /// <summary>
        /// Outer-strand pieces as HalbCalc fills them: Ha0 slack at or below eap, Hae elastic
        /// reload up to eam, Hap first-loading polynomial up to 0.5, Ha5 straight-line extension
        /// beyond 0.5.
        /// </summary>
        public enum HaAlgorithmType
        {
            Ha0 = 0, Hae = 1, Hap = 2, Ha5 = 3
        }
        /// <summary>
        /// Core pieces, same meaning with eb, ebp and ebm.
        /// </summary>
        public enum HbAlgorithmType
        {
            Hb0 = 0, Hbe = 1, Hbp = 2, Hb5 = 3
        }
        /// <summary>
        /// OuterHa and CoreHb mark a boundary of one strand; BothHaHb marks one shared by both
        /// after key rounding. EaEbPostiveLimit is a top mark, and MarkLowLimit and MarkHighLimit
        /// bound the search range.
        /// </summary>
        public enum RegionMarkType
        {
            OuterHa = 0, CoreHb = 1, BothHaHb = 2, EaEbPostiveLimit = 3, MarkLowLimit = 4, MarkHighLimit = 5
        }
        /// <summary>
        /// Records which quantity a mark's value measures: temperature, horizontal tension or outer
        /// strain.
        /// </summary>
        public enum VariableMarkType
        {
            TisVariable = 0, HisVariable = 1, eAisVariable = 2
        }
        public class AutoSagginCriteria
        {
            public CalcHaHbH.WeatherCase theWeatherCase;
            public CalcHaHbH.CableCondition AutoSaggingCableCondition;
            public double PcntRTS;
            public double MaxTension;
            public double MaxCatnery;
            public double eR;
        }
        public class WeatherCase
        {
            public string Description;
            public double AirDensityFactor;
            private double WindPresure;
            public double WireIceThickness;//t_in
            public double WireIceDensity;
            public double WireIceLoad;
            public double WireTempT;
            public double AmbientTempT;
            public double WeatherLoadFactor;
            public double KnescConstant;
            public string WireWindHeightAdjustModel;
            public double WireGustResponseFactor;
            public double WindVelocity { get; set; }

            /// <summary>
            /// Resultant weight per foot under ice and wind. Ice weight uses the ring of thickness
            /// t around diameter D: area pi*t*(D + t) square inches, /144 to square feet, times
            /// density. Wind load is pressure on the iced diameter D + 2t converted to feet. The
            /// two combine as sqrt((w + wi)^2 + wWind^2) plus KnescConstant.
            /// </summary>
            public double calculateEffectiveWindAndIceLoad(double OutsideDiameter, double wUnitWeight)
            {
                // Stores the pressure in the private WindPresure field as a side effect of each
                // call.
                WindPresure = this.AirDensityFactor * Math.Pow(this.WindVelocity, 2);
                // Example: D 1 in, t 0.5 in, density 57 gives 57*pi*0.5*1.5/144 ≈ 0.933 lb/ft.
                double wi = this.WireIceDensity * Math.PI * this.WireIceThickness * (OutsideDiameter + this.WireIceThickness) / 144;
                double wWind = WindPresure * (OutsideDiameter + 2 * this.WireIceThickness) / 12;
                // Vertical and wind loads are perpendicular, so they add as a vector.
                // KnescConstant is then added as a plain offset.
                double WWi = Math.Sqrt(Math.Pow((wUnitWeight + wi), 2) + Math.Pow(wWind , 2)) + this.KnescConstant;
                double WWWi = WWi;
                return WWWi;
            }
        }
        /// <summary>
        /// Conductor data shared by all cases: span geometry, section data and one OuterStrand and
        /// one CoreStrand holding the curve coefficients. Sspan is horizontal length and
        /// Sinclination the vertical difference between supports; both feed every eS and sag
        /// formula.
        /// </summary>
        public class Conductor
        {
            public string Name { get; set; }
            public string Discription { get; set; }
            /// <summary>
            /// Multiplies every strand curve value and slope to turn strain into tension, and sets
            /// the elastic reload slope A*E.
            /// </summary>
            public double AConductorArea { get; set; }//sq.in.
            public double OutsideDiameter { get; set; }//in
            public double TR_RefT { get; set; }//F
            public double wUnitWeight { get; set; }//lb/ft
            /// <summary>
            /// Used by the sag solver as the top H mark (twice this value) and by the 10-year creep
            /// step cap.
            /// </summary>
            public double RTSUltimateTension { get; set; }//lb
            public double Sspan { get; set; }//ft
            public double Sinclination { get; set; } //ft
            public bool isTW { get; set; }
            private bool misTW = false;

            /// <summary>
            /// Both strand objects exist from construction; their coefficients default to 0 until
            /// set.
            /// </summary>
            public CalcHaHbH.Conductor.OuterStrand outerStrand = new CalcHaHbH.Conductor.OuterStrand();
            public CalcHaHbH.Conductor.CoreStrand coreStrand = new CalcHaHbH.Conductor.CoreStrand();

            //for epsilon A, for Aluminium, aluminium alloy, invar
            public class OuterStrand
            {
                /// <summary>
                /// strain-stress relation: constant term
                /// </summary>
                public double a0 { get; set; }
                /// <summary>
                /// First-loading polynomial coefficients in ea, with a0 as the constant term.
                /// HalbCalc evaluates the polynomial and multiplies by AConductorArea.
                /// </summary>
                public double a1 { get; set; }
                public double a2 { get; set; }
                public double a3 { get; set; }
                public double a4 { get; set; }

                /// <summary>
                /// strain-stress relation at ea = 0.5: a0 + a1 eam + a2 eam^2 + a3 eam^3 + a4 eam^4
                /// </summary>
                public double a5
                {
                    get
                    {
                        return (a0 + 0.5 * a1 + 0.25 * a2 + 0.125 * a3 + 0.0625 * a4);
                    }
                    // Assignments are discarded, so a5 always follows a0..a4.
                    set
                    {
                    }
                }
                public double a6
                {
                    get
                    {
                        // Slope of the polynomial at ea = 0.5: a1 + 2(0.5)a2 + 3(0.25)a3 +
                        // 4(0.125)a4. The straight line past 0.5 therefore joins the curve with
                        // matching value and slope. Writes are discarded.
                        return (a1 + a2 + 0.75 * a3 + 0.5 * a4);
                    }
                    set
                    {
                    }
                }

                /// <summary>
                /// Coefficient of termal expansion
                /// </summary>
                public double CTE { get; set; }// Coefficient_of_Thermal_Expansion, CTE
                /// <summary>
                /// Slope of the elastic reload line between eap and eam.
                /// LoadAfterValueAfterScuccessCalc also uses it to find the new slack strain.
                /// </summary>
                public double EfinalModulusElasticity { get; set; } //Final_Modulus_of_Elacticity, E

                /// <summary>
                /// Polynomial coefficients of the creep stress strain curve
                /// </summary>
                public double c0 { get; set; }
                /// <summary>
                /// Used only by HalbCalcCreep10YR, which applies the creep polynomial with no slack
                /// or elastic pieces.
                /// </summary>
                public double c1 { get; set; }
                public double c2 { get; set; }
                public double c3 { get; set; }
                public double c4 { get; set; }
            }
            /// <summary>
            /// for strand steel (epsilonB)
            /// </summary>
            public class CoreStrand
            {
                /// <summary>
                /// Core first-loading coefficients in eb, the counterparts of a0..a4.
                /// </summary>
                public double b0 { get; set; }
                public double b1 { get; set; }
                public double b2 { get; set; }
                public double b3 { get; set; }
                public double b4 { get; set; }

                public double b5
                {
                    get
                    {
                        // Core polynomial value at eb = 0.5. Writes are discarded.
                        return (b0 + 0.5 * b1 + 0.25 * b2 + 0.125 * b3 + 0.0625 * b4);
                    }
                    set
                    {

                    }
                }
                public double b6
                {
                    get
                    {
                        // Core polynomial slope at eb = 0.5, b1 + b2 + 0.75 b3 + 0.5 b4. Writes
                        // are discarded.
                        return (b1 + b2 + 0.75 * b3 + 0.5 * b4);
                    }
                    set
                    {

                    }
                }

                public double CTE { get; set; }// Coefficient_of_Thermal_Expansion, CTE
                /// <summary>
                /// When this is 1 or less, HblbCalc, HblbGradientEa and both HblbGradientH methods
                /// return 0 and the installation balance sets eb to 0. DoCalcKneePointH skips its
                /// solve.
                /// </summary>
                public double EfinalModulusElasticity { get; set; } //Final_Modulus_of_Elacticity, E

                /// <summary>
                /// Core creep polynomial coefficients, used by HblbCalcCreep10YR.
                /// </summary>
                public double d0 { get; set; }
                public double d1 { get; set; }
                public double d2 { get; set; }
                public double d3 { get; set; }
                public double d4 { get; set; }

            }
        }
        /// <summary>
        /// Strain history of the two strands. eam and ebm are the largest strains reached; eap and
        /// ebp are the strains at which each strand goes slack after unloading from that maximum,
        /// as set by LoadAfterValueAfterScuccessCalc.
        /// </summary>
        public class StrainLoadingValue
        {
            public double eap { get; set; }
            public double eam { get; set; }
            public double ebp { get; set; }
            public double ebm { get; set; }
        }

        /// <summary>
        /// State common to every case: inputs (H, TC, er, effectiveWeightForCalc, condVal), strains
        /// and piece tensions written during evaluation, catenary outputs from DoCalcSagFt, and the
        /// bisection bracket. The static helpers read and write these fields in place, so each
        /// residual evaluation overwrites the previous one's strains.
        /// </summary>
        public class AllCalculation
        {
            public CalcHaHbH.CableCondition cableCondition;
            /// <summary>
            /// After a tension evaluation at most one of Ha0, Hae, Hap and Ha5 is nonzero, showing
            /// which piece produced Halb; the Hb fields work the same way for the core.
            /// </summary>
            public double Ha0 { get; set; }
            /// <summary>
            /// Percent excess of arc length over chord, recomputed from H on each evaluation.
            /// </summary>
            public double eS { get; set; }
            /// <summary>
            /// Strain term subtracted from eS besides thermal strain. The installation solve
            /// derives it; the other cases only read it, so it must be set on them before they
            /// solve.
            /// </summary>
            public double er { get; set; }
            public double ea { get; set; }
            /// <summary>
            /// Outer thermal strain CTE*(TC - TR_RefT), written during evaluation.
            /// </summary>
            public double eaT { get; set; }

            public double eb { get; set; }
            public double ebT { get; set; }

            public double Hae { get; set; }
            public double Hap { get; set; }
            public double Ha5 { get; set; }

            public double Hb0 { get; set; }
            /// <summary>
            /// Outer-strand tension; with Hblb it must sum to H at a solution.
            /// </summary>
            public double Halb { get; set; }

            public double Hbe { get; set; }
            public double Hbp { get; set; }
            public double Hb5 { get; set; }

            public double Hblb { get; set; }

            public CalcHaHbH.Conductor condVal { get; set; }

            /// <summary>
            /// Conductor temperature in the units of TR_RefT. It is an input for most cases, the
            /// unknown for TemperatureAtMaxSagCalculation and an output of the knee solve.
            /// </summary>
            public double TC { get; set; }
            /// <summary>
            /// Horizontal tension. Every catenary expression divides by it, so it must be nonzero
            /// whenever geometry is evaluated.
            /// </summary>
            public double H { get; set; }

            /// <summary>
            /// History before this case, read by every piece selection. valAftLoading receives the
            /// history after a successful solve and leaves valBfLoading unchanged.
            /// </summary>
            public CalcHaHbH.StrainLoadingValue valBfLoading = new CalcHaHbH.StrainLoadingValue();
            public CalcHaHbH.StrainLoadingValue valAftLoading = new CalcHaHbH.StrainLoadingValue();

            public double TotalTension { get; set; }
            /// <summary>
            /// Weight per foot used in the catenary: bare weight or a wind-and-ice resultant.
            /// </summary>
            public double effectiveWeightForCalc { get; set; }
            /// <summary>
            /// Result in feet. Solvers write -100 or -1 into it on some failures.
            /// </summary>
            public double Sag { get; set; }//sagft
            public double XL { get; set; }
            public double XR { get; set; }
            public double XD { get; set; }
            public double XM { get; set; }//XM = (XL-XR)/2
            public double DL { get; set; }
            public double DR { get; set; }
            public double hD { get; set; }
            public double TL { get; set; }
            public double TR { get; set; }

            /// <summary>
            ///  convergence = the tolerence can allow  in numerical compuation
            /// </summary>
            public double TargetConvergence { get; set; }
            /// <summary>
            /// Newton loops run max(MaxIteration, 20) steps, so values below 20 still give 20;
            /// bisection allows 100 times that many.
            /// </summary>
            public int MaxIteration { get; set; }

            /// <summary>
            /// Called after each solve attempt and, in the knee and creep solves, on every Newton
            /// step. The base does nothing.
            /// </summary>
            public virtual void dumpResults()
            {
            }
            /// <summary>
            /// Completes region marks sorted by key. Each interior single-strand mark gets the
            /// other strand's pieces from the nearest following mark of that strand, or failing
            /// that the nearest preceding one. Then every mark gets Newton seeds between its
            /// neighbours, and with four or more marks the end marks take pieces from their inner
            /// neighbours.
            /// </summary>
            public void HRegionSort(SortedList<long, CalcHaHbH.CalculationRegionMark> ToBeSorted)
            {
                // With 0 or 1 marks there are no neighbours to seed from, so nothing changes.
                if (ToBeSorted.Count <= 1) return;
                IList<long> regionKeyList = ToBeSorted.Keys;
                // Only interior marks are completed here; the first and last are handled after the
                // seed pass.
                for (int index = 1; index < regionKeyList.Count - 1; index++)
                {
                    long theKey = regionKeyList[index];
                    if (ToBeSorted[theKey].MarkType == CalcHaHbH.RegionMarkType.OuterHa)
                    {
                        for (int index_H2 = index + 1; index_H2 < regionKeyList.Count - 1; index_H2++)
                        {
                            long theKey_H2 = regionKeyList[index_H2];
                            if (ToBeSorted[theKey_H2].MarkType == CalcHaHbH.RegionMarkType.CoreHb | ToBeSorted[theKey_H2].MarkType == CalcHaHbH.RegionMarkType.BothHaHb)
                            {
                                // An outer-only mark does not change the core piece, so both of
                                // its sides take the core piece in force on the low side of the
                                // next core mark.
                                ToBeSorted[theKey].HLessAlgoForB = ToBeSorted[theKey_H2].HLessAlgoForB;
                                ToBeSorted[theKey].HMoreAlgoForB = ToBeSorted[theKey].HLessAlgoForB;
                                break;
                            }
                        }
                        if (ToBeSorted[theKey].HLessAlgoForB == null)
                        {
                            // No later core mark: search backward and use the closest earlier core
                            // mark's more-side piece, the core piece in force past that mark.
                            for (int index_H3 = index - 1; index_H3 >= 1; index_H3--)
                            {
                                long theKey_H3 = regionKeyList[index_H3];
                                if (ToBeSorted[theKey_H3].MarkType == CalcHaHbH.RegionMarkType.CoreHb | ToBeSorted[theKey_H3].MarkType == CalcHaHbH.RegionMarkType.BothHaHb)
                                {
                                    ToBeSorted[theKey].HLessAlgoForB = ToBeSorted[theKey_H3].HMoreAlgoForB;
                                    ToBeSorted[theKey].HMoreAlgoForB = ToBeSorted[theKey].HLessAlgoForB;
                                    break;
                                }
                            }
                        }

                    }
                    else if (ToBeSorted[theKey].MarkType == CalcHaHbH.RegionMarkType.CoreHb)
                    {
                        for (int index_H2 = index + 1; index_H2 < regionKeyList.Count - 1; index_H2++)
                        {
                            long theKey_H2 = regionKeyList[index_H2];
                            if (ToBeSorted[theKey_H2].MarkType == CalcHaHbH.RegionMarkType.OuterHa | ToBeSorted[theKey_H2].MarkType == CalcHaHbH.RegionMarkType.BothHaHb)
                            {
                                // Mirror case: a core-only mark takes the outer piece from the
                                // next outer or shared mark's low side.
                                ToBeSorted[theKey].HLessAlgoForA = ToBeSorted[theKey_H2].HLessAlgoForA;
                                ToBeSorted[theKey].HMoreAlgoForA = ToBeSorted[theKey].HLessAlgoForA;
                                break;
                            }
                        }
                        if (ToBeSorted[theKey].HLessAlgoForA == null)
                        {
                            for (int index_H3 = index - 1; index_H3 >= 1; index_H3--)
                            {
                                long theKey_H3 = regionKeyList[index_H3];
                                if (ToBeSorted[theKey_H3].MarkType == CalcHaHbH.RegionMarkType.OuterHa | ToBeSorted[theKey_H3].MarkType == CalcHaHbH.RegionMarkType.BothHaHb)
                                {
                                    // Backward fallback for the outer piece, taken from the
                                    // previous outer mark's more side.
                                    ToBeSorted[theKey].HLessAlgoForA = ToBeSorted[theKey_H3].HMoreAlgoForA;
                                    ToBeSorted[theKey].HMoreAlgoForA = ToBeSorted[theKey].HLessAlgoForA;
                                    break;
                                }
                            }
                        }

                    }
                } // skip non Ha or Hb

                // Seeds sit one-third of the way from each mark toward its neighbour. Example,
                // marks 10, 40, 100: mark 10 more seed 19.99; mark 40 less 30.01 and more 59.98;
                // mark 100 less 80.02.
                for (int index = 0; index < regionKeyList.Count; index++) //recalculation of the seeds of each region
                {
                    long theKey = regionKeyList[index];
                    if (index == 0)
                    {
                        // The first mark has no low side and the last no high side. The solve
                        // loops never try these sentinel seeds.
                        ToBeSorted[theKey].RegionLessVarValueSeed = double.MinValue;
                        ToBeSorted[theKey].RegionMoreVarValueSeed = (double)(0.667 * ToBeSorted[theKey].MarkValueDbl + 0.333 * ToBeSorted[regionKeyList[index + 1]].MarkValueDbl);
                    }
                    else if (index != regionKeyList.Count - 1)
                    {
                        ToBeSorted[theKey].RegionLessVarValueSeed = (double)(0.667 * ToBeSorted[theKey].MarkValueDbl + 0.333 * ToBeSorted[regionKeyList[index - 1]].MarkValueDbl);
                        ToBeSorted[theKey].RegionMoreVarValueSeed = (double)(0.667 * ToBeSorted[theKey].MarkValueDbl + 0.333 * ToBeSorted[regionKeyList[index + 1]].MarkValueDbl);
                    }
                    else if (index == regionKeyList.Count - 1)
                    {
                        ToBeSorted[theKey].RegionLessVarValueSeed = (double)(0.667 * ToBeSorted[theKey].MarkValueDbl + 0.333 * ToBeSorted[regionKeyList[index - 1]].MarkValueDbl);
                        ToBeSorted[theKey].RegionMoreVarValueSeed = double.MaxValue;
                    }
                    else CalcHaHbH.LoggerWriter.WriteLine("Should not be here");

                }
                // With four or more marks, the first mark's more side takes the pieces on the
                // second mark's less side, and the last mark's less side takes those on the
                // second-to-last mark's more side.
                if (ToBeSorted.Count >= 4)
                {
                    long secondMark = ToBeSorted.Keys[1];
                    ToBeSorted.First().Value.HMoreAlgoForA = ToBeSorted[secondMark].HLessAlgoForA;
                    ToBeSorted.First().Value.HMoreAlgoForB = ToBeSorted[secondMark].HLessAlgoForB;
                    long lastSecondMark = ToBeSorted.Keys[ToBeSorted.Count - 2];
                    ToBeSorted.Last().Value.HLessAlgoForA = ToBeSorted[lastSecondMark].HMoreAlgoForA;
                    ToBeSorted.Last().Value.HLessAlgoForB = ToBeSorted[lastSecondMark].HMoreAlgoForB;
                }
            } //RegionSort

            /// <summary>
            /// A solve-variable value paired with its residual Halb + Hblb - H.
            /// </summary>
            public class BisectMark
            {
                public double MarkValue { get; set; }
                public double TagetValue { get; set; }
            }
            /// <summary>
            /// Bisection bracket: pMark holds a point with positive residual and nMark one with
            /// negative residual. The MaxValue/MinValue sentinels mean that side has not been seen.
            /// </summary>
            public class BisectMarkPairs
            {
                public BisectMark pMark;
                public BisectMark nMark;

                public BisectMarkPairs()
                {
                    pMark = new BisectMark();
                    pMark.MarkValue = double.MaxValue;
                    pMark.TagetValue = double.MaxValue;
                    nMark = new BisectMark();
                    nMark.MarkValue = double.MinValue;
                    nMark.TagetValue = double.MinValue;
                }

                public void clear()
                {
                    pMark.MarkValue = double.MaxValue;
                    pMark.TagetValue = double.MaxValue;
                    nMark.MarkValue = double.MinValue;
                    nMark.TagetValue = double.MinValue;
                }
                /// <summary>
                /// Keeps, on each side, the point whose residual is closest to zero so far.
                /// Example: pMark residual 40; a new residual 12 replaces it, a new residual 55
                /// does not.
                /// </summary>
                public void updateMark(double newMarkValue, double newTargetValue)
                {
                    if (newTargetValue > CalcHaHbH.Convergence)
                    {
                        if (this.pMark.TagetValue > newTargetValue)
                        {
                            this.pMark.MarkValue = newMarkValue;
                            this.pMark.TagetValue = newTargetValue;
                        }
                    }
                    // Residuals within plus or minus Convergence fall through both tests, since
                    // they are solutions rather than bracket ends.
                    if (newTargetValue < -CalcHaHbH.Convergence)
                    {
                        if (this.nMark.TagetValue < newTargetValue)
                        {
                            this.nMark.MarkValue = newMarkValue;
                            this.nMark.TagetValue = newTargetValue;
                        }
                    }
                }

                /// <summary>
                /// Replaces the side matching the residual's sign even when the new residual is
                /// larger in size; the bisection loops narrow the bracket this way.
                /// </summary>
                public void shrinkAndUpdateBisectMark(double newMarkValue, double newTargetValue)
                {
                    if (newTargetValue > CalcHaHbH.Convergence)
                    {
                        this.pMark.MarkValue = newMarkValue;
                        this.pMark.TagetValue = newTargetValue;
                    }
                    if (newTargetValue < -CalcHaHbH.Convergence)
                    {
                        this.nMark.MarkValue = newMarkValue;
                        this.nMark.TagetValue = newTargetValue;
                    }

                }
            }
            /// <summary>
            /// Filled by every Newton evaluation through updateMark, so failed runs still leave a
            /// bracket for bisection. Each Do... method clears it first.
            /// </summary>
            public BisectMarkPairs bisectPairs = new BisectMarkPairs();

            /// <summary>
            /// Builds the history left by this case. The maximum strain becomes the larger of the
            /// reached strain and the prior maximum. If the strand was loaded past its old slack
            /// point, the new slack strain comes from unloading elastically from that maximum: eap
            /// = eam - Halb/(A*E).
            /// </summary>
            public void LoadAfterValueAfterScuccessCalc()
            {
                this.valAftLoading.eam = Math.Max(this.ea, this.valBfLoading.eam);
                // Example: eam 0.3, Halb 1260, A 0.7, E 9000 gives eap = 0.3 - 1260/6300 = 0.1. At
                // or below the old eap the strand was slack and eap stays as it was.
                if (this.ea > this.valBfLoading.eap)
                    this.valAftLoading.eap = this.valAftLoading.eam - this.Halb/*halb, applied load*/ / (this.condVal.AConductorArea * this.condVal.outerStrand.EfinalModulusElasticity);
                else
                    this.valAftLoading.eap = this.valBfLoading.eap;

                this.valAftLoading.ebm = Math.Max(this.eb, this.valBfLoading.ebm);
                // Core uses Hblb and the core modulus. A core modulus of 1 or less leaves ebp at
                // its prior value while ebm still tracks the maximum.
                if (this.eb > this.valBfLoading.ebp && this.condVal.coreStrand.EfinalModulusElasticity > 1)
                    this.valAftLoading.ebp = this.valAftLoading.ebm - this.Hblb/*hblb, applied load*/ / (this.condVal.AConductorArea * this.condVal.coreStrand.EfinalModulusElasticity);
                else
                    this.valAftLoading.ebp = this.valBfLoading.ebp;
            }//LoadAfterValueAfterScuccessCalc
        } // end of public class AllCalculation

        /// <summary>
        /// new installiation condition
        /// </summary>
        public class InitialInstallation : CalcHaHbH.AllCalculation//functions of install condition, all functions relative with ea
        {
            /// <summary>
            /// will be used by all functions in this class
            /// </summary>
            private SortedList<long, CalcHaHbH.CalculationRegionMark> EaCalcRegions = new SortedList<long, CalcHaHbH.CalculationRegionMark>();
            public bool useRegionsOptimazation;

            /// <summary>
            /// Sets the installation search range: a low mark at ea 0.001 (key 1) and a high mark
            /// at ea 50 (key 50000). There are no interior marks, so Newton runs clamp ea against
            /// these two values.
            /// </summary>
            public void InitHcalaucationRegions()
            {
                this.useRegionsOptimazation = true;
                this.EaCalcRegions.Clear();
                CalcHaHbH.CalculationRegionMark HLowLimit = new CalcHaHbH.CalculationRegionMark();
                HLowLimit.MarkType = CalcHaHbH.RegionMarkType.MarkLowLimit;
                HLowLimit.MarkValueDbl = 0.001;
                HLowLimit.RegionLessVarValueSeed = 0.0005;
                HLowLimit.RegionMoreVarValueSeed = 0.0015;
                HLowLimit.MarkValueInt = 1;
                HLowLimit.VarType = CalcHaHbH.VariableMarkType.eAisVariable;
                this.EaCalcRegions.Add(HLowLimit.MarkValueInt, HLowLimit);

                CalcHaHbH.CalculationRegionMark HHighLimit = new CalcHaHbH.CalculationRegionMark();
                HHighLimit.MarkType = CalcHaHbH.RegionMarkType.MarkHighLimit;
                HHighLimit.MarkValueDbl = 50.0;
                HHighLimit.RegionLessVarValueSeed = 25;
                HHighLimit.RegionMoreVarValueSeed = 90;
                HHighLimit.MarkValueInt = 50000;
                HHighLimit.VarType = CalcHaHbH.VariableMarkType.eAisVariable;
                this.EaCalcRegions.Add(HHighLimit.MarkValueInt, HHighLimit);

                // With only these two marks, the sort sets the seeds that are tried: 0.667*0.001 +
                // 0.333*50 ≈ 16.6507 on the low mark's more side, and 0.667*50 + 0.333*0.001 ≈
                // 33.3503 on the high mark's less side.
                HRegionSort(this.EaCalcRegions);
            }

            public CalcHaHbH.WeatherCase dominatedWeatherCase = null;
            /// <summary>
            /// A new conductor has no strain history, so all four history strains start at 0. Any
            /// positive ea then falls on the first-loading polynomial or its extension.
            /// </summary>
            public InitialInstallation()
            {
                this.valBfLoading.eap = 0;
                this.valBfLoading.eam = 0;
                this.valBfLoading.ebp = 0;
                this.valBfLoading.ebm = 0;
            }

            /// <summary>
            /// Hy(eA) = AconducterArea * Ey(eA) * eA, y = ast of ap or am, that is last time calculate load before loading case
            /// </summary>
            protected double HalbGradientEa()
            {
                // Derivative of Halb with respect to ea on the pieces HalbCalc uses: area times a6
                // past 0.5, the polynomial's derivative on first loading, A*E on elastic reload,
                // and 0 when slack.
                double retGradient = 0;
                if (this.ea > 0.5 && this.ea > this.valBfLoading.eam)//a6 = a1+a2+0.75*a3+0.5*a4
                    retGradient = this.condVal.AConductorArea * this.condVal.outerStrand.a6;
                else if (this.ea > this.valBfLoading.eam && this.ea <= 0.5)
                    retGradient = this.condVal.AConductorArea * (
                      this.condVal.outerStrand.a1 +
                      2 * this.condVal.outerStrand.a2 * this.ea +
                      3 * this.condVal.outerStrand.a3 * Math.Pow(this.ea, 2) +
                      4 * this.condVal.outerStrand.a4 * Math.Pow(this.ea, 3)
                      );
                else if (this.ea > this.valBfLoading.eap && this.ea <= this.valBfLoading.eam)
                    retGradient = this.condVal.AConductorArea * this.condVal.outerStrand.EfinalModulusElasticity;
                else
                    retGradient = 0;
                return retGradient;

            }

            /// <summary>
            /// Derivative of Hblb with respect to ea. With TC fixed, eb = ea + eaT - ebT, so
            /// deb/dea is 1 and the core curve's slope in eb is used directly.
            /// </summary>
            protected double HblbGradientEa()
            {
                double retGradient = 0;

                // No load-bearing core adds no slope.
                if (this.condVal.coreStrand.EfinalModulusElasticity <= 1) return retGradient;
                if (this.eb > 0.5 && this.eb > this.valBfLoading.ebm)
                    retGradient = this.condVal.AConductorArea * this.condVal.coreStrand.b6;
                else if (this.eb > this.valBfLoading.ebm && this.eb <= 0.5)
                    retGradient = this.condVal.AConductorArea * (
                      this.condVal.coreStrand.b1 +
                      2 * this.condVal.coreStrand.b2 * this.eb +
                      3 * this.condVal.coreStrand.b3 * Math.Pow(this.eb, 2) +
                      4 * this.condVal.coreStrand.b4 * Math.Pow(this.eb, 3)
                      );
                else if (this.eb > this.valBfLoading.ebp && this.eb <= this.valBfLoading.ebm)
                    retGradient = this.condVal.AConductorArea * this.condVal.coreStrand.EfinalModulusElasticity;
                else
                    retGradient = 0;
                return retGradient;
            }

            /// <summary>
            /// Residual for the installation solve, with H and TC fixed and ea the unknown. eb
            /// follows from ea through the two thermal strains, each strand's tension comes from
            /// its curve piece, and er is set to whatever makes eS = ea + eaT + er hold for the
            /// given H. Returns Halb + Hblb - H.
            /// </summary>
            protected double HaPlusHbMinusH()
            {
                this.eaT = (this.condVal.outerStrand.CTE) * (this.TC - this.condVal.TR_RefT);
                if (this.condVal.coreStrand.EfinalModulusElasticity > 1)
                {
                    this.ebT = this.condVal.coreStrand.CTE * (this.TC - this.condVal.TR_RefT);
                    // Both strands share total strain: ea + eaT = eb + ebT. Example: ea 0.1, eaT
                    // 0.06, ebT 0.03 gives eb 0.13.
                    this.eb = this.ea + this.eaT - this.ebT;
                }
                else
                {
                    // No load-bearing core: eb 0 sends the core block below into its zero branch.
                    this.ebT = 0;
                    this.eb = 0;
                }
                double retH = 0;
                if (this.ea > 0.5 && this.ea > this.valBfLoading.eam)//a6 = a1+a2+0.75*a3+0.5*a4
                {
                    retH = this.condVal.AConductorArea * (
                                this.condVal.outerStrand.a5 +
                                   this.condVal.outerStrand.a6 * (this.ea - 0.5)
                            );

                    this.Ha0 = 0;
                    this.Hae = 0;
                    this.Hap = 0;
                    this.Ha5 = retH;
                }
                else if (this.valBfLoading.eam < this.ea && this.ea <= 0.5)
                {
                    retH = this.condVal.AConductorArea * (
                                this.condVal.outerStrand.a0 +
                                   this.condVal.outerStrand.a1 * this.ea +
                                   this.condVal.outerStrand.a2 * Math.Pow(this.ea, 2) +
                                   this.condVal.outerStrand.a3 * Math.Pow(this.ea, 3) +
                                   this.condVal.outerStrand.a4 * Math.Pow(this.ea, 4)
                                );
                    this.Ha0 = 0;
                    this.Hae = 0;
                    this.Hap = retH;
                    this.Ha5 = 0;
                }
                else if (this.ea > this.valBfLoading.eap && this.ea <=this.valBfLoading.eam)
                {
                    retH = this.condVal.AConductorArea * this.condVal.outerStrand.EfinalModulusElasticity *
                                    (this.ea - this.valBfLoading.eap);
                    this.Ha0 = 0;
                    this.Hae = retH;
                    this.Hap = 0;
                    this.Ha5 = 0;
                }
                else if (this.ea <= this.valBfLoading.eap && retH == 0)
                {
                    retH = 0;
                    this.Ha0 = retH;
                    this.Hae = 0;
                    this.Hap = 0;
                    this.Ha5 = 0;
                }
                // Outer piece selection mirrors HalbCalc but uses the ea set by the caller instead
                // of deriving it from eS.
                this.Halb = retH;

                // Exact zero eb is read as "no core", so every core field is zeroed.
                if (this.eb == 0)
                {
                    this.Hblb = 0;
                    this.Hb0 = 0;
                    this.Hbe = 0;
                    this.Hbp = 0;
                    this.Hb5 = 0;
                }
                else
                {

                    if (this.eb > 0.5 && this.eb > this.valBfLoading.ebm)//b6 = b1+b2+0.75*b3+0.5*b4
                    {
                        retH = this.condVal.AConductorArea * (
                                    this.condVal.coreStrand.b5 +
                                       this.condVal.coreStrand.b6 * (this.eb - 0.5)
                                );

                        this.Hb0 = 0;
                        this.Hbe = 0;
                        this.Hbp = 0;
                        this.Hb5 = retH;
                    }
                    else if (this.valBfLoading.ebm < this.eb && this.eb <= 0.5)
                    {
                        retH = this.condVal.AConductorArea * (
                                    this.condVal.coreStrand.b0 +
                                       this.condVal.coreStrand.b1 * this.eb +
                                       this.condVal.coreStrand.b2 * Math.Pow(this.eb, 2) +
                                       this.condVal.coreStrand.b3 * Math.Pow(this.eb, 3) +
                                       this.condVal.coreStrand.b4 * Math.Pow(this.eb, 4)
                                    );
                        this.Hb0 = 0;
                        this.Hbe = 0;
                        this.Hbp = retH;
                        this.Hb5 = 0;
                    }
                    else if (this.eb > this.valBfLoading.ebp && this.eb <= this.valBfLoading.ebm)
                    {
                        retH = this.condVal.AConductorArea * this.condVal.coreStrand.EfinalModulusElasticity *
                                (this.eb - this.valBfLoading.ebp);
                        this.Hb0 = 0;
                        this.Hbe = retH;
                        this.Hbp = 0;
                        this.Hb5 = 0;
                    }
                    else if (this.eb <= this.valBfLoading.ebp && retH == 0)
                    {
                        retH = 0;
                        this.Hb0 = retH;
                        this.Hbe = 0;
                        this.Hbp = 0;
                        this.Hb5 = 0;
                    }
                    this.Hblb = retH;
                }
                // eS depends only on H and geometry, which are fixed here, so it is the same on
                // every step; er takes up the difference.
                double effectiveDistanceForCalc = this.effectiveWeightForCalc * this.condVal.Sspan;
                double X1 = effectiveDistanceForCalc / (2 * this.H);
                double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                double SinclinationSquare = Math.Pow(this.condVal.Sinclination, 2);
                double SspanSquare = Math.Pow(this.condVal.Sspan, 2);
                double DeltaLengthSinhSquare = Math.Pow(SinhDistLoadRatio, 2);
                this.eS = 100 * Math.Sqrt(SinclinationSquare + DeltaLengthSinhSquare) / Math.Sqrt(SspanSquare + SinclinationSquare) - 100;
                this.er = this.eS - this.eaT - this.ea;
                return this.Halb + this.Hblb - this.H;
            }

            /// <summary>
            /// Slope of the residual in ea. H is fixed, so there is no -1 term.
            /// </summary>
            protected double HaPlusHbMinusHGradientEa()
            {
                double hAgradientEa = this.HalbGradientEa();
                double hBgradientEa = this.HblbGradientEa();
                return hAgradientEa + hBgradientEa;
            }


            /// <summary>
            /// Fallback when no Newton run converged. It needs both a positive and a negative
            /// residual from earlier updateMark calls, or returns false at once. It then tries the
            /// midpoint ea and moves the bracket side matching the residual's sign, up to
            /// 100*max(MaxIteration, 20) steps (2000 when MaxIteration is below 20).
            /// </summary>
            private bool BisectInitialInstallation()
            {
                if (this.bisectPairs.pMark.MarkValue == double.MaxValue | this.bisectPairs.nMark.MarkValue == double.MinValue)
                {
                    return (false);
                }
                else
                {
                    double lastMark;
                    double Htemp;
                    bool Hfound = false;

                    int trackEscape = 100 * Math.Max(this.MaxIteration, 20);
                    int tempTrack = trackEscape;
                    while (!Hfound)
                    {
                        lastMark = (this.bisectPairs.pMark.MarkValue + this.bisectPairs.nMark.MarkValue) / 2.0;
                        this.ea = lastMark;
                        Htemp = this.HaPlusHbMinusH();
                        if (Math.Abs(Htemp) <= CalcHaHbH.Convergence)
                        {
                            // On success it finishes like OneSeedCalcNewton: eS and er for the
                            // found ea, history update, sag and the absolute residual.
                            this.bisectPairs.shrinkAndUpdateBisectMark(this.ea, Htemp);
                            double effectiveDistanceForCalc = this.effectiveWeightForCalc * this.condVal.Sspan;
                            double X1 = effectiveDistanceForCalc / (2 * this.H);
                            double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                            double SinclinationSquare = Math.Pow(this.condVal.Sinclination, 2);
                            double SspanSquare = Math.Pow(this.condVal.Sspan, 2);
                            double DeltaLengthSinhSquare = Math.Pow(SinhDistLoadRatio, 2);
                            this.eS = 100 * Math.Sqrt(SinclinationSquare + DeltaLengthSinhSquare) / Math.Sqrt(SspanSquare + SinclinationSquare) - 100;
                            this.er = this.eS - this.ea - this.eaT;
                            this.LoadAfterValueAfterScuccessCalc();
                            this.Sag = CalcHaHbH.DoCalcSagFt(this);
                            this.TargetConvergence = Math.Abs(Htemp);
                            Hfound = true;
                            break;
                        }
                        tempTrack -= 1;
                        if (tempTrack <= 0)
                        {
                            break;
                        }
                        this.bisectPairs.shrinkAndUpdateBisectMark(this.ea, Htemp);
                    }
                    return (Hfound);
                }
            }

            /// <summary>
            /// Newton on ea from the ea already in the field: next = ea - f/f', with f from
            /// HaPlusHbMinusH and f' from HaPlusHbMinusHGradientEa. Every evaluated point goes into
            /// bisectPairs.
            /// </summary>
            private bool OneSeedCalcNewton()// Newton Method for H, H constraint equation: fx = H1+H2-H= Ox10, Ox10 == zero
            {
                double HTemp;

                HTemp = this.HaPlusHbMinusH();
                this.bisectPairs.updateMark(this.ea, HTemp);
                double hPrimeGradient = this.HaPlusHbMinusHGradientEa();
                double nextSeed = this.ea - HTemp / hPrimeGradient;

                for (int index = 0; index < Math.Max(this.MaxIteration, 20); index++)
                {
                    if (Math.Abs(HTemp) <= CalcHaHbH.Convergence)
                    {
                        break;
                    }
                    // A step past the high mark moves only halfway from the current ea to that
                    // mark, and a step below the low mark halfway toward it, so ea stays inside
                    // [0.001, 50]. Example: ea 30 with a step to 80 gives ea 40.
                    if (nextSeed > this.EaCalcRegions.Last().Value.MarkValueDbl) this.ea = (this.ea + this.EaCalcRegions.Last().Value.MarkValueDbl) / 2.0;
                    else
                    {
                        if (nextSeed < this.EaCalcRegions.First().Value.MarkValueDbl) this.ea = (this.ea + this.EaCalcRegions.First().Value.MarkValueDbl) / 2.0;
                        else
                            this.ea = nextSeed;
                    }
                    HTemp = this.HaPlusHbMinusH();
                    this.bisectPairs.updateMark(this.ea, HTemp);
                    hPrimeGradient = this.HaPlusHbMinusHGradientEa();
                    // A zero slope means ea is on the slack pieces of both strands, where the
                    // residual no longer changes with ea, so the run stops.
                    if (hPrimeGradient != 0) nextSeed = this.ea - HTemp / hPrimeGradient;
                    else
                    {
                        break;
                    }
                }
                // eS and er are recomputed for the final ea before the history update reads them.
                if (Math.Abs(HTemp) <= CalcHaHbH.Convergence)
                {
                    double effectiveDistanceForCalc = this.effectiveWeightForCalc * this.condVal.Sspan;
                    double X1 = effectiveDistanceForCalc / (2 * this.H);
                    double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                    double SinclinationSquare = Math.Pow(this.condVal.Sinclination, 2);
                    double SspanSquare = Math.Pow(this.condVal.Sspan, 2);
                    double DeltaLengthSinhSquare = Math.Pow(SinhDistLoadRatio, 2);
                    this.eS = 100 * Math.Sqrt(SinclinationSquare + DeltaLengthSinhSquare) / Math.Sqrt(SspanSquare + SinclinationSquare) - 100;
                    this.er = this.eS - this.ea - this.eaT;
                    this.LoadAfterValueAfterScuccessCalc();
                    this.Sag = CalcHaHbH.DoCalcSagFt(this);
                    this.TargetConvergence = Math.Abs(HTemp);
                    return true;
                }
                else
                {
                    // On failure the signed residual is kept, not its magnitude; the region loop
                    // stores it on the mark.
                    this.TargetConvergence = HTemp;
                    return false;
                }

            }

            /// <summary>
            /// Solves the installation case: given H, TC, weight and conductor, finds ea and with
            /// it eb, er, history and sag. Newton is tried from the less seed of each mark after
            /// the first and the more seed of each mark before the last, in key order. It stops at
            /// the first run that converges and records each attempt on its mark; if none converges
            /// it bisects. Sag is written only on success.
            /// </summary>
            public void DoCalcInitialInstallationEa()
            {
                // Clearing the bracket keeps residuals from an earlier solve out of this solve's
                // bisection.
                this.bisectPairs.clear();
                double effectiveDistanceForCalc = effectiveWeightForCalc * this.condVal.Sspan;
                double X1 = effectiveDistanceForCalc / (2 * this.H);
                double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                double SinclinationSquare = Math.Pow(this.condVal.Sinclination, 2);
                double SspanSquare = Math.Pow(this.condVal.Sspan, 2);
                double DeltaLengthSinhSquare = Math.Pow(SinhDistLoadRatio, 2);
                this.eS = 100 * Math.Sqrt(SinclinationSquare + DeltaLengthSinhSquare) / Math.Sqrt(SspanSquare + SinclinationSquare) - 100;

                this.InitHcalaucationRegions();
                this.useRegionsOptimazation = true;

                if (!this.useRegionsOptimazation)
                {
                    if (!this.OneSeedCalcNewton())
                    {
                        this.Sag = -100;
                    }
                    this.dumpResults();
                }
                else
                {
                    IList<long> regionKeyList = this.EaCalcRegions.Keys;
                    int index = 0;
                    bool foundH = false;
                    for (; index < regionKeyList.Count; index++)
                    {
                        // Loop order matters: for each mark, the less-side seed is tried before
                        // the more-side seed, and the first success ends the search.
                        long key = regionKeyList[index];
                        if (index > 0)
                        {
                            this.ea = this.EaCalcRegions[key].RegionLessVarValueSeed;
                            if (this.OneSeedCalcNewton())
                            {
                                this.EaCalcRegions[key].RegionLessCalcResult = true;
                                foundH = true;
                                this.EaCalcRegions[key].RegionLessTargetValueReached = this.TargetConvergence;
                                break;
                            }
                            else
                            {
                                this.EaCalcRegions[key].RegionLessCalcResult = false;
                                this.EaCalcRegions[key].RegionLessTargetValueReached = this.TargetConvergence;
                            }
                        }
                        if (index != regionKeyList.Count - 1)
                        {
                            this.ea = this.EaCalcRegions[key].RegionMoreVarValueSeed;
                            if (this.OneSeedCalcNewton())
                            {
                                this.EaCalcRegions[key].RegionMoreCalcResult = true;
                                foundH = true;
                                this.EaCalcRegions[key].RegionMoreTargetValueReached = this.TargetConvergence;
                                break;
                            }
                            else
                            {
                                this.EaCalcRegions[key].RegionMoreCalcResult = false;
                                this.EaCalcRegions[key].RegionMoreTargetValueReached = this.TargetConvergence;
                            }
                        }
                    } // end for (*RegionSeedIter)
                    // Bisection reuses every point recorded during the failed Newton runs.
                    if (!foundH) foundH = this.BisectInitialInstallation();
                    this.dumpResults();
                }
            }
        } //end of public class InitialInstallation

        /// <summary>
        /// the knee point after initial installation, before load: the case symbol is "KneePoint"
        /// </summary>
        public class KneePointAfterInitialInstallation : CalcHaHbH.AllCalculation
        {
            /// <summary>
            /// Set before calculation
            /// </summary>
            /// <param name="pastStrainVal"></param>
            public void InitBeforeLoadCondition(CalcHaHbH.StrainLoadingValue pastStrainVal)
            {
                // Loads the history and holds ea at the slack strain eap, where the outer strand
                // just carries nothing. eaCalc and ebCalc then derive TC from this fixed ea.
                this.valBfLoading.eap = pastStrainVal.eap;
                this.ea = this.valBfLoading.eap;
                this.valBfLoading.eam = pastStrainVal.eam;
                this.valBfLoading.ebp = pastStrainVal.ebp;
                this.valBfLoading.ebm = pastStrainVal.ebm;
            }

            /// <summary>
            /// HalbGradientH, after stiffening, applied load on Ha = total load , partial derivative
            /// </summary>
            /// <returns></returns>
            protected double HalbGradientH()
            {
                return (0); //because there is no load on Ha after final ea
            }

            /// <summary>
            /// HblbGradientH: applied load at K+1 equal H-K, and eps_A equal K epsion
            /// </summary>
            /// <returns></returns>
            protected double HblbGradientH()
            {
                double retH = 0;

                // Refreshes eb, and with it TC and the thermal strains, at the current H before
                // the slope is taken.
                this.eb = CalcHaHbH.ebCalc(this.condVal, this.effectiveWeightForCalc, this);

                double effectiveDistanceForCalc = this.effectiveWeightForCalc * this.condVal.Sspan;
                double X1 = effectiveDistanceForCalc / (2 * this.H);
                double SinhDistLoadRatio = 2 * this.H / this.effectiveWeightForCalc * Math.Sinh(X1);
                // X5 and X6 give d(eS)/dH. With L = (2H/w)sinh(X1), dL/dH = (2/w)sinh X1 -
                // (S/H)cosh X1, and eS = 100*sqrt(h^2 + L^2)/chord - 100 gives X6 = X5*100*dL/dH.
                double X5 = SinhDistLoadRatio / (Math.Sqrt(Math.Pow(this.condVal.Sspan, 2) + Math.Pow(this.condVal.Sinclination, 2)) * Math.Sqrt(Math.Pow(this.condVal.Sinclination, 2) + Math.Pow(SinhDistLoadRatio, 2)));
                double X6 = X5 * (200 / this.effectiveWeightForCalc * Math.Sinh(X1) - 100 * this.condVal.Sspan / this.H * Math.Cosh(X1));
                // With ea fixed, TC moves with eS, so eb = (eS - er) - (CTE_core/CTE_outer)(eS -
                // er - ea) and deb/dH = X6*(1 - CTE_core/CTE_outer). Example: a CTE ratio of 0.5
                // halves X6.
                double HgradientH = X6 * (1 - this.condVal.coreStrand.CTE / this.condVal.outerStrand.CTE);

                // Past 0.5 the slope is the extension line's slope b6, regardless of ebm.
                if (this.eb > 0.5)
                {
                    retH = this.condVal.AConductorArea *
              (this.condVal.coreStrand.b6 * HgradientH);
                }
                else if (this.eb > this.valBfLoading.ebm && this.eb <= 0.5)
                {
                    retH = this.condVal.AConductorArea * (
                 this.condVal.coreStrand.b1 * (HgradientH) +
                 2 * this.condVal.coreStrand.b2 * this.eb * (HgradientH) +
                 3 * this.condVal.coreStrand.b3 * Math.Pow(this.eb, 2) * (HgradientH) +
                 4 * this.condVal.coreStrand.b4 * Math.Pow(this.eb, 3) * (HgradientH)
                 );
                }
                else if (this.eb > this.valBfLoading.ebp && this.eb <= this.valBfLoading.ebm)
                {
                    retH = this.condVal.AConductorArea *
                  this.condVal.coreStrand.EfinalModulusElasticity * (HgradientH);
                }
                else
                {
                    // Slack piece: a forward difference over 0.001 in H. HblbCalc at H + 0.001
                    // also rewrites eb, TC and the Hb fields; only H is restored before returning.
                    double savedH = this.H;
                    double savedHblb = this.Hblb;
                    double deltaH = 0.001;
                    this.H = savedH + deltaH;
                    double shiftedHblb = CalcHaHbH.HblbCalc(this.condVal, this.effectiveWeightForCalc, this);
                    retH = (shiftedHblb - savedHblb) / deltaH;
                    this.H = savedH;
                    CalcHaHbH.PrintLoggin("Use heuristics to calculate directives");
                }
                return retH;
            }

            /// <summary>
            /// Halb is always 0 here because HalbCalc returns early for this type, so the root is
            /// where the core alone carries H.
            /// </summary>
            protected double HaPlusHbMinusH()
            {
                this.Halb = CalcHaHbH.HalbCalc(this.condVal, this.effectiveWeightForCalc, this);
                this.Hblb = CalcHaHbH.HblbCalc(this.condVal, this.effectiveWeightForCalc, this);
                return (this.Halb + this.Hblb - this.H);
            }

            protected double HaPlusHbMinusHGradientH()
            {
                double hAgradientH = this.HalbGradientH();
                double hBgradientH = this.HblbGradientH();

                // The -1 is the derivative of the -H term.
                return hAgradientH + hBgradientH - 1;
            }

            /// <summary>
            /// Finds the H at which the core alone carries the tension with the outer strand at its
            /// slack strain, and the temperature TC where that happens. Plain Newton from the H
            /// already in the field, so the caller must set a nonzero starting H; no region marks,
            /// clamping or bisection are used.
            /// </summary>
            public void DoCalcKneePointH()
            {

                // Without a load-bearing core there is no knee. H 0, TC -100 and Sag 0 are
                // returned as markers.
                if (this.condVal.coreStrand.EfinalModulusElasticity <= 1)
                {
                    this.H = 0;
                    this.TC = -100;
                    this.Sag = 0;
                }
                else
                {
                    this.bisectPairs.clear();


                    double HTemp;
                    // The first evaluation also sets TC, through ebCalc.
                    HTemp = this.HaPlusHbMinusH();
                    double hPrimeGradient = this.HaPlusHbMinusHGradientH();
                    double nextSeed = this.H - HTemp / hPrimeGradient;

                    for (int index = 0; index < Math.Max(this.MaxIteration, 20); index++)
                    {
                        // dumpResults runs on every step, including the step that finds
                        // convergence.
                        this.dumpResults();
                        if (Math.Abs(HTemp) <= CalcHaHbH.Convergence)
                        {
                            break;
                        }
                        this.H = nextSeed;
                        HTemp = this.HaPlusHbMinusH();
                        hPrimeGradient = this.HaPlusHbMinusHGradientH();
                        nextSeed = this.H - HTemp / hPrimeGradient;
                    }
                    if (Math.Abs(HTemp) <= CalcHaHbH.Convergence)
                    {
                        // On success the history update, sag and absolute residual follow the
                        // converged H and TC.
                        this.LoadAfterValueAfterScuccessCalc();
                        this.Sag = CalcHaHbH.DoCalcSagFt(this);
                        this.TargetConvergence = Math.Abs(HTemp);
                        this.dumpResults();
                    }
                    else
                    {
                        // Failure markers: TargetConvergence 100, H and Sag -100.
                        this.TargetConvergence = 100;
                        this.H = -100;
                        this.Sag = -100;
                    }
                }
            }
        }

        /// <summary>
        /// Ice weather and wind after the knee point; the case symbol is wti
        /// </summary>
        public class WindTAndIceLoadSag : CalcHaHbH.SagAtGivenTCalc
        {
            /// <summary>
            /// Weather inputs and derived loads (ice thickness, ice weight per foot, wind speed,
            /// wind load per foot, resultant), kept for reporting after InitBeforeLoadCondition.
            /// </summary>
            public double iceTin;
            public double wi;
            public double Vwmph;
            public double Ww;
            public double Wwi;

            public override void dumpResults()
            {
                base.dumpResults();
            }
            public void InitBeforeLoadCondition(CalcHaHbH.StrainLoadingValue pastStrainVal, CalcHaHbH.WeatherCase WindIceWethCaseIn)
            {
                // The sag solve runs at the weather case's wire temperature, not the ambient
                // value.
                this.TC = WindIceWethCaseIn.WireTempT;
                this.iceTin = WindIceWethCaseIn.WireIceThickness;
                this.Vwmph = WindIceWethCaseIn.WindVelocity;

                // Ice weight per foot, the same expression as
                // WeatherCase.calculateEffectiveWindAndIceLoad.
                this.wi = WindIceWethCaseIn.WireIceDensity * Math.PI * WindIceWethCaseIn.WireIceThickness * (this.condVal.OutsideDiameter + WindIceWethCaseIn.WireIceThickness) / 144;
                // Wind load per foot on the iced diameter; unlike the WeatherCase method, it does
                // not store the pressure.
                this.Ww = WindIceWethCaseIn.AirDensityFactor * Math.Pow(WindIceWethCaseIn.WindVelocity, 2) * ((this.condVal.OutsideDiameter + 2 * WindIceWethCaseIn.WireIceThickness) / 12);
                this.Wwi = Math.Sqrt(Math.Pow(this.condVal.wUnitWeight + wi, 2) + Math.Pow(this.Ww, 2)) + WindIceWethCaseIn.KnescConstant;
                // All later catenary and strain formulas use this resultant as the weight per
                // foot.
                this.effectiveWeightForCalc = this.Wwi;
                this.valBfLoading.eap = pastStrainVal.eap;
                this.valBfLoading.eam = pastStrainVal.eam;
                this.valBfLoading.ebp = pastStrainVal.ebp;
                this.valBfLoading.ebm = pastStrainVal.ebm;
            }

            /// <summary>
            /// Runs the inherited sag solve at the weather temperature and weight. That solve
            /// clears the bracket again and needs er and a starting H already set.
            /// </summary>
            public void DoCalcWindIceSag()
            {

                this.bisectPairs.clear();
                this.DoCalcSagAtGivenT();
            }
        }

        /// <summary>
        /// the calculation of tmperature at max sag
        /// </summary>
        public class TemperatureAtMaxSagCalculation : CalcHaHbH.AllCalculation
        {
            /// <summary>
            /// Temperature marks keyed by temperature times 100, rounded.
            /// </summary>
            private SortedList<long, CalcHaHbH.CalculationRegionMark> TCalcRegions = new SortedList<long, CalcHaHbH.CalculationRegionMark>();
            public bool useRegionsOptimazation;

            /// <summary>
            /// Builds temperature marks where a strand changes piece at fixed H and er. Since ea =
            /// eS - er - CTE(T - TR_RefT), strain reaches a boundary e at T = (eS - er - e)/CTE +
            /// TR_RefT. Higher temperature lowers strain, so each mark's less side has the
            /// higher-strain piece.
            /// </summary>
            public void InitHcalaucationRegions()
            {
                // Region marks are built only when both strands have eap < eam < 0.5 and ebp < ebm
                // < 0.5. Otherwise one Newton run is made from the TC already set.
                if(valBfLoading.eap < valBfLoading.eam & valBfLoading.eam < 0.5 & valBfLoading.ebp < valBfLoading.ebm & valBfLoading.ebm < 0.5)
                    useRegionsOptimazation = true;
                else
                {
                    this.useRegionsOptimazation = false; return;
                }

                this.TCalcRegions.Clear();

                CalcHaHbH.CalculationRegionMark tempLowLimit = new CalcHaHbH.CalculationRegionMark();
                tempLowLimit.MarkType = CalcHaHbH.RegionMarkType.MarkLowLimit;
                // Fixed low bound at -50 (key -5000), used by the Newton clamp.
                tempLowLimit.MarkValueDbl = -50;
                tempLowLimit.MarkValueInt = -5000;
                tempLowLimit.VarType = CalcHaHbH.VariableMarkType.TisVariable;
                this.TCalcRegions.Add(tempLowLimit.MarkValueInt, tempLowLimit);

                #region T limit
                {
                    // Temperature where ea equals eap. Example: eS 0.2, eap 0.05, er 0.02, CTE
                    // 0.0012, TR_RefT 70 gives T ≈ 178.3, key 17833.
                    double temp = 1 / condVal.outerStrand.CTE * (eS - valBfLoading.eap - er) + condVal.TR_RefT;
                    CalcHaHbH.CalculationRegionMark HA_LessLowerLimit = new CalcHaHbH.CalculationRegionMark();
                    HA_LessLowerLimit.MarkValueDbl = temp;
                    HA_LessLowerLimit.MarkValueInt = Convert.ToInt64(HA_LessLowerLimit.MarkValueDbl * 100);
                    HA_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.OuterHa;
                    HA_LessLowerLimit.VarType = CalcHaHbH.VariableMarkType.TisVariable;
                    // Below this temperature ea exceeds eap (elastic reload); above it the outer
                    // strand is slack.
                    HA_LessLowerLimit.HLessAlgoForA = CalcHaHbH.HaAlgorithmType.Hae;
                    HA_LessLowerLimit.HMoreAlgoForA = CalcHaHbH.HaAlgorithmType.Ha0;
                    this.TCalcRegions.Add(HA_LessLowerLimit.MarkValueInt, HA_LessLowerLimit);
                }
                {
                    double temp = 1 / condVal.coreStrand.CTE * (eS - valBfLoading.ebp - er) + condVal.TR_RefT;
                    long tempLong = Convert.ToInt64(temp * 100);
                    CalcHaHbH.CalculationRegionMark HB_LessLowerLimit;
                    // Boundaries within the same hundredth of a degree share one mark, which
                    // becomes BothHaHb when it already held an outer boundary.
                    if (this.TCalcRegions.ContainsKey(tempLong))
                    {
                        HB_LessLowerLimit = this.TCalcRegions[tempLong];
                        if (HB_LessLowerLimit.MarkType == CalcHaHbH.RegionMarkType.OuterHa)
                            HB_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;

                    }
                    else
                    {
                        HB_LessLowerLimit = new CalcHaHbH.CalculationRegionMark();
                        HB_LessLowerLimit.MarkValueInt = tempLong;
                        HB_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.CoreHb;
                        this.TCalcRegions.Add(HB_LessLowerLimit.MarkValueInt, HB_LessLowerLimit);
                    }
                    HB_LessLowerLimit.MarkValueDbl = temp;
                    HB_LessLowerLimit.VarType = CalcHaHbH.VariableMarkType.TisVariable;
                    HB_LessLowerLimit.HLessAlgoForB = CalcHaHbH.HbAlgorithmType.Hbe;
                    HB_LessLowerLimit.HMoreAlgoForB = CalcHaHbH.HbAlgorithmType.Hb0;
                }
                {
                    // Temperature where ea equals eam. The polynomial applies below it and elastic
                    // reload above.
                    double temp = 1 / condVal.outerStrand.CTE * (eS - valBfLoading.eam - er) + condVal.TR_RefT;
                    long tempLong = Convert.ToInt64(temp * 100);
                    CalcHaHbH.CalculationRegionMark HA_LessLowerLimit;
                    if (this.TCalcRegions.ContainsKey(tempLong))
                    {
                        HA_LessLowerLimit = this.TCalcRegions[tempLong];
                        if (HA_LessLowerLimit.MarkType == CalcHaHbH.RegionMarkType.CoreHb)
                            HA_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;
                    }
                    else
                    {
                        HA_LessLowerLimit = new CalcHaHbH.CalculationRegionMark();
                        HA_LessLowerLimit.MarkValueInt = tempLong;
                        HA_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.OuterHa;
                        this.TCalcRegions.Add(HA_LessLowerLimit.MarkValueInt, HA_LessLowerLimit);
                    }
                    HA_LessLowerLimit.MarkValueDbl = temp;
                    HA_LessLowerLimit.VarType = CalcHaHbH.VariableMarkType.TisVariable;

                    HA_LessLowerLimit.HLessAlgoForA = CalcHaHbH.HaAlgorithmType.Hap;
                    HA_LessLowerLimit.HMoreAlgoForA = CalcHaHbH.HaAlgorithmType.Hae;
                }

                {
                    double temp = 1 / condVal.coreStrand.CTE * (eS - valBfLoading.ebm - er) + condVal.TR_RefT;
                    CalcHaHbH.CalculationRegionMark HB_LessLowerLimit;
                    long tempLong = Convert.ToInt64(temp * 100);
                    if (this.TCalcRegions.ContainsKey(tempLong))
                    {
                        HB_LessLowerLimit = this.TCalcRegions[tempLong];
                        if (HB_LessLowerLimit.MarkType == CalcHaHbH.RegionMarkType.OuterHa)
                            HB_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;
                    }
                    else
                    {
                        HB_LessLowerLimit = new CalcHaHbH.CalculationRegionMark();
                        HB_LessLowerLimit.MarkValueInt = tempLong;
                        HB_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.CoreHb;
                        this.TCalcRegions.Add(HB_LessLowerLimit.MarkValueInt, HB_LessLowerLimit);
                    }
                    HB_LessLowerLimit.MarkValueDbl = temp;
                    HB_LessLowerLimit.VarType = CalcHaHbH.VariableMarkType.TisVariable;
                    HB_LessLowerLimit.HLessAlgoForB = CalcHaHbH.HbAlgorithmType.Hbp;
                    HB_LessLowerLimit.HMoreAlgoForB = CalcHaHbH.HbAlgorithmType.Hbe;
                }

                {
                    double temp = 1 / condVal.outerStrand.CTE * (eS - 0.5 - er) + condVal.TR_RefT;
                    CalcHaHbH.CalculationRegionMark HA_LessLowerLimit;
                    // The 0.5 boundaries are added only when their temperature is above 0.
                    if (temp > 0)
                    {
                        long tempLong = Convert.ToInt64(temp * 100);
                        if (this.TCalcRegions.ContainsKey(tempLong))
                        {
                            HA_LessLowerLimit = this.TCalcRegions[tempLong];
                            if (HA_LessLowerLimit.MarkType == CalcHaHbH.RegionMarkType.CoreHb)
                                HA_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;
                        }
                        else
                        {
                            HA_LessLowerLimit = new CalcHaHbH.CalculationRegionMark();
                            HA_LessLowerLimit.MarkValueInt = tempLong;
                            HA_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.OuterHa;
                            this.TCalcRegions.Add(HA_LessLowerLimit.MarkValueInt, HA_LessLowerLimit);
                        }
                        HA_LessLowerLimit.MarkValueDbl = temp;
                        HA_LessLowerLimit.VarType = CalcHaHbH.VariableMarkType.TisVariable;
                        HA_LessLowerLimit.HLessAlgoForA = CalcHaHbH.HaAlgorithmType.Ha5;
                        HA_LessLowerLimit.HMoreAlgoForA = CalcHaHbH.HaAlgorithmType.Hap;
                    }
                }
                {
                    double temp = 1 / condVal.coreStrand.CTE * (eS - 0.5 - er) + condVal.TR_RefT;
                    CalcHaHbH.CalculationRegionMark HB_LessLowerLimit;
                    if (temp > 0)
                    {
                        long tempLong = Convert.ToInt64(temp * 100);
                        if (this.TCalcRegions.ContainsKey(tempLong))
                        {
                            HB_LessLowerLimit = this.TCalcRegions[tempLong];
                            if (HB_LessLowerLimit.MarkType == CalcHaHbH.RegionMarkType.OuterHa)
                                HB_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;
                        }
                        else
                        {
                            HB_LessLowerLimit = new CalcHaHbH.CalculationRegionMark();
                            HB_LessLowerLimit.MarkValueInt = tempLong;
                            HB_LessLowerLimit.MarkType = CalcHaHbH.RegionMarkType.CoreHb;
                            this.TCalcRegions.Add(HB_LessLowerLimit.MarkValueInt, HB_LessLowerLimit);
                        }
                        HB_LessLowerLimit.MarkValueDbl = temp;
                        HB_LessLowerLimit.VarType = CalcHaHbH.VariableMarkType.TisVariable;
                        HB_LessLowerLimit.HLessAlgoForB = CalcHaHbH.HbAlgorithmType.Hb5;
                        HB_LessLowerLimit.HMoreAlgoForB = CalcHaHbH.HbAlgorithmType.Hbp;
                    }
                }
                // Top mark at the higher of the two temperatures where a strand's strain falls to
                // 0.
                double tempHigherLimit = Math.Max(1 / condVal.outerStrand.CTE * (eS - er) + condVal.TR_RefT,
                             1 / condVal.coreStrand.CTE * (eS - er) + condVal.TR_RefT);
                CalcHaHbH.CalculationRegionMark HigherLimit = new CalcHaHbH.CalculationRegionMark();
                // The key is raised by 1 until unused, so this Add never meets an existing key.
                long tempmark = Convert.ToInt64(tempHigherLimit * 100);
                while (this.TCalcRegions.ContainsKey(tempmark)) tempmark += 1;
                HigherLimit.MarkValueInt = tempmark;
                HigherLimit.MarkValueDbl = tempHigherLimit;
                HigherLimit.MarkType = CalcHaHbH.RegionMarkType.EaEbPostiveLimit;
                HigherLimit.VarType = CalcHaHbH.VariableMarkType.TisVariable;
                this.TCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);
                #endregion T limit

                // Seeds are one-third of the way toward each neighbour. Example: marks -50 and 60
                // give the low mark a more-side seed ≈ -13.37.
                HRegionSort(this.TCalcRegions);
            }

            public override void dumpResults()
            {
                base.dumpResults();
                if (!this.useRegionsOptimazation) return;
                IList<long> regionKeyList = this.TCalcRegions.Keys;
                for (int index = 0; index < regionKeyList.Count; index++)
                {
                    long key = regionKeyList[index];
                }
            }
            /// <summary>
            /// Derives H from the Sag already stored, using the parabolic estimate H =
            /// wS^2/(8*Sag), so Sag and effectiveWeightForCalc must be set first. eS then stays
            /// fixed for the temperature solve. Example: w 1, S 1000, Sag 25 gives H 5000.
            /// </summary>
            public void InitBeforeLoadCondition(CalcHaHbH.StrainLoadingValue pastStrainVal)
            {
                this.H = this.effectiveWeightForCalc * Math.Pow(this.condVal.Sspan, 2) / (8 * this.Sag);
                double effectiveDistanceForCalc = this.effectiveWeightForCalc * this.condVal.Sspan;
                double X1 = effectiveDistanceForCalc / (2 * this.H);
                double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                double SinclinationSquare = Math.Pow(this.condVal.Sinclination, 2);
                double SspanSquare = Math.Pow(this.condVal.Sspan, 2);
                double DeltaLengthSinhSquare = Math.Pow(SinhDistLoadRatio, 2);
                this.eS = 100 * Math.Sqrt(SinclinationSquare + DeltaLengthSinhSquare) / Math.Sqrt(SspanSquare + SinclinationSquare) - 100;
                this.valBfLoading.eap = pastStrainVal.eap;
                this.valBfLoading.eam = pastStrainVal.eam;
                this.valBfLoading.ebp = pastStrainVal.ebp;
                this.valBfLoading.ebm = pastStrainVal.ebm;
            }

            /// <summary>
            /// Residual with H fixed and TC the unknown. HalbCalc and HblbCalc derive ea and eb
            /// from TC through the thermal strains.
            /// </summary>
            protected double HaPlusHbMinusH()
            {
                this.Halb = CalcHaHbH.HalbCalc(this.condVal, this.effectiveWeightForCalc, this);
                this.Hblb = CalcHaHbH.HblbCalc(this.condVal, this.effectiveWeightForCalc, this);
                return (this.Halb + this.Hblb - this.H);
            }

            protected double HalbGradientTC()
            {
                double retGradient = 0;
                // ea = eS - er - CTE(TC - TR_RefT), so dea/dTC = -CTE, and each piece's slope in
                // ea is multiplied by it.
                double dcncCTE = 0 - this.condVal.outerStrand.CTE;
                if (this.ea > 0.5)//a6 = a1+a2+0.75*a3+0.5*a4
                    retGradient = this.condVal.AConductorArea * (
                        this.condVal.outerStrand.a6 * (dcncCTE));
                else if (this.ea > this.valBfLoading.eam && this.ea <= 0.5)
                    retGradient = this.condVal.AConductorArea * (
                      this.condVal.outerStrand.a1 * (dcncCTE) +
                      2 * this.condVal.outerStrand.a2 * this.ea * (dcncCTE) +
                      3 * this.condVal.outerStrand.a3 * Math.Pow(this.ea, 2) * (dcncCTE) +
                      4 * this.condVal.outerStrand.a4 * Math.Pow(this.ea, 3) * (dcncCTE)
                      );
                else if (this.ea > this.valBfLoading.eap && this.ea <= this.valBfLoading.eam)
                    retGradient = this.condVal.AConductorArea * this.condVal.outerStrand.EfinalModulusElasticity * (dcncCTE);
                else
                {
                    // At or below eap: forward difference over 0.001 degree. HalbCalc also
                    // rewrites ea and the Ha fields; only TC is restored.
                    double savedTC = this.TC;
                    double savedHalb = this.Halb;
                    double deltaTC = 0.001;
                    this.TC = savedTC + deltaTC;
                    double shiftedHalb = CalcHaHbH.HalbCalc(this.condVal, this.effectiveWeightForCalc, this);
                    retGradient = (shiftedHalb - savedHalb) / deltaTC;
                    this.TC = savedTC;
                    CalcHaHbH.PrintLoggin("Use heuristics to calculate directives");
                }

                return retGradient;

            }

            /// <summary>
            /// Core counterpart of HalbGradientTC, using the core CTE as the chain factor and a
            /// forward difference on the slack piece.
            /// </summary>
            protected double HblbGradientTC()
            {
                double retGradient = 0;
                double dccnCTE = 0 - this.condVal.coreStrand.CTE;
                if (this.eb > 0.5)//b6 = b1+b2+0.75*b3+0.5*b4
                    retGradient = this.condVal.AConductorArea * (
                        this.condVal.coreStrand.b6 * (dccnCTE));
                else if (this.eb > this.valBfLoading.ebm && this.eb <= 0.5)
                    retGradient = this.condVal.AConductorArea * (
                      this.condVal.coreStrand.b1 * (dccnCTE) +
                      2 * this.condVal.coreStrand.b2 * this.eb * (dccnCTE) +
                      3 * this.condVal.coreStrand.b3 * Math.Pow(this.eb, 2) * (dccnCTE) +
                      4 * this.condVal.coreStrand.b4 * Math.Pow(this.eb, 3) * (dccnCTE)
                      );
                else if (this.eb > this.valBfLoading.ebp && this.eb <= this.valBfLoading.ebm)
                    retGradient = this.condVal.AConductorArea * this.condVal.coreStrand.EfinalModulusElasticity * (dccnCTE);
                else
                {
                    double savedTC = this.TC;
                    double savedHblb = this.Hblb;
                    double deltaTC = 0.001;
                    this.TC = savedTC + deltaTC;
                    double shiftedHblb = CalcHaHbH.HblbCalc(this.condVal, this.effectiveWeightForCalc, this);
                    retGradient = (shiftedHblb - savedHblb) / deltaTC;
                    this.TC = savedTC;
                    CalcHaHbH.PrintLoggin("Use heuristics to calculate directives");
                }

                return retGradient;
            }

            /// <summary>
            /// Slope of the residual in TC. H is fixed, so there is no -1 term.
            /// </summary>
            protected double HaPlusHbMinusHGradientTC()
            {
                double hAgradientH = this.HalbGradientTC();
                double hBgradientH = this.HblbGradientTC();
                return hAgradientH + hBgradientH;
            }


            /// <summary>
            /// Bisection on TC between the best positive and negative residuals. Success updates
            /// history and TargetConvergence but not Sag, which is an input here.
            /// </summary>
            private bool BisectTemperatureMaxSag()
            {
                if (this.bisectPairs.pMark.MarkValue == double.MaxValue | this.bisectPairs.nMark.MarkValue == double.MinValue)
                {
                    return (false);
                }
                else
                {
                    double lastMark;
                    double Htemp;
                    bool found = false;
                    int trackEscape = 100 * Math.Max(this.MaxIteration, 20);
                    int tempTrack = trackEscape;
                    while (!found)
                    {
                        lastMark = (this.bisectPairs.pMark.MarkValue + this.bisectPairs.nMark.MarkValue) / 2.0;
                        this.TC = lastMark;
                        Htemp = this.HaPlusHbMinusH();
                        if (Math.Abs(Htemp) <= CalcHaHbH.Convergence)
                        {
                            this.LoadAfterValueAfterScuccessCalc();
                            this.TargetConvergence = Math.Abs(Htemp);
                            found = true;
                            break;
                        }
                        tempTrack -= 1;
                        if (tempTrack <= 0)
                        {
                            break;
                        }
                        // Here the bracket narrows through shrinkAndUpdateBisectMark, which replaces
                        // the mark on the side given by the residual's sign.
                        this.bisectPairs.shrinkAndUpdateBisectMark(this.TC, Htemp);
                    }
                    return found;
                }
            }


            /// <summary>
            /// Newton on TC from the TC in the field. Steps beyond the highest or lowest
            /// temperature mark move halfway from the current TC toward that mark.
            /// </summary>
            private bool OneSeedCalcNewton()// Newton Method for T, constraint equation: fx = H1+H2-H= Ox10, Ox10 == zero
            {
                double HTemp;

                HTemp = this.HaPlusHbMinusH();
                this.bisectPairs.updateMark(this.TC, HTemp);
                double hPrimeGradient = this.HaPlusHbMinusHGradientTC();
                double nextSeed = this.TC - HTemp / hPrimeGradient;

                for (int index = 0; index < Math.Max(this.MaxIteration, 20); index++)
                {
                    if (Math.Abs(HTemp) <= CalcHaHbH.Convergence)
                    {
                        break;
                    }

                    // With no marks there is nothing to clamp against, so the run stops after the
                    // first evaluation.
                    if (this.TCalcRegions.Count == 0)
                    {
                        break;
                    }
                    if (nextSeed > this.TCalcRegions.Last().Value.MarkValueDbl) this.TC = (this.TC + this.TCalcRegions.Last().Value.MarkValueDbl) / 2.0;
                    else
                    {
                        if (nextSeed < this.TCalcRegions.First().Value.MarkValueDbl) this.TC = (this.TC + this.TCalcRegions.First().Value.MarkValueDbl) / 2.0;
                        else
                            this.TC = nextSeed;
                    }

                    HTemp = this.HaPlusHbMinusH();
                    this.bisectPairs.updateMark(this.TC, HTemp);
                    hPrimeGradient = this.HaPlusHbMinusHGradientTC();
                    if (hPrimeGradient != 0) nextSeed = this.TC - HTemp / hPrimeGradient;
                    else
                    {
                        break;
                    }
                }
                if (Math.Abs(HTemp) <= CalcHaHbH.Convergence)
                {
                    // Sag stays as given; only the strain history and residual are updated.
                    this.LoadAfterValueAfterScuccessCalc();
                    this.TargetConvergence = Math.Abs(HTemp);
                    return true;
                }
                else
                {
                    this.TargetConvergence = HTemp;
                    return false;
                }

            }


            /// <summary>
            /// Solves for the temperature at which the conductor, held at the H from
            /// InitBeforeLoadCondition, balances; eS, er and history must already be set. It uses
            /// the seed-then-bisect order of the other region solvers. Sag becomes -100 only when
            /// the no-region Newton run fails.
            /// </summary>
            public void DoCalcTemperatureMaxSag()
            {
                this.bisectPairs.clear();
                this.InitHcalaucationRegions();
                if (!this.useRegionsOptimazation)
                {
                    if (!this.OneSeedCalcNewton())
                    {
                        this.Sag = -100;
                    }
                    this.dumpResults();
                }
                else
                {
                    IList<long> regionKeyList = this.TCalcRegions.Keys;
                    int index = 0;
                    bool foundH = false;
                    for (; index < regionKeyList.Count; index++)
                    {
                        long key = regionKeyList[index];
                        if (index > 0)
                        {
                            this.TC = this.TCalcRegions[key].RegionLessVarValueSeed;
                            if (this.OneSeedCalcNewton())
                            {
                                this.TCalcRegions[key].RegionLessCalcResult = true;
                                foundH = true;
                                this.TCalcRegions[key].RegionLessTargetValueReached = this.TargetConvergence;
                                break;
                            }
                            else
                            {
                                this.TCalcRegions[key].RegionLessCalcResult = false;
                                this.TCalcRegions[key].RegionLessTargetValueReached = this.TargetConvergence;
                            }
                        }
                        if (index != regionKeyList.Count - 1)
                        {
                            this.TC = this.TCalcRegions[key].RegionMoreVarValueSeed;
                            if (this.OneSeedCalcNewton())
                            {
                                this.TCalcRegions[key].RegionMoreCalcResult = true;
                                foundH = true;
                                this.TCalcRegions[key].RegionMoreTargetValueReached = this.TargetConvergence;
                                break;
                            }
                            else
                            {
                                this.TCalcRegions[key].RegionMoreCalcResult = false;
                                this.TCalcRegions[key].RegionMoreTargetValueReached = this.TargetConvergence;

                            }
                        }
                    } // end for (*RegionSeedIter)
                    if (!foundH) foundH = this.BisectTemperatureMaxSag();
                    this.dumpResults();
                }
            }
        }

        /// <summary>
        /// this is the sag at given T
        /// </summary>
        public class SagAtGivenTCalc : CalcHaHbH.AllCalculation
        {
            /// <summary>
            /// H marks keyed by H rounded to the nearest integer.
            /// </summary>
            private SortedList<long, CalcHaHbH.CalculationRegionMark> HCalcRegions = new SortedList<long, CalcHaHbH.CalculationRegionMark>();
            public bool useRegionsOptimazation;

            /// <summary>
            /// Builds H marks where a strand's strain reaches eap, eam or 0.5 at fixed TC. It uses
            /// the level-span parabolic estimate eS ≈ 100w^2S^2/(24H^2), which gives H =
            /// 5wS/sqrt(6(e + er + CTE(TC - TR_RefT))). Larger H means less sag and smaller eS, so
            /// each mark's less side has the higher-strain piece.
            /// </summary>
            public void InitHCalculationRegions()
            {
                this.HCalcRegions.Clear();
                // Region search is used for three history shapes: both maxima at most 0.5, an
                // all-zero history, or either strand loaded past 0.5. Any other history gives one
                // Newton run from the current H.
                if (valBfLoading.eap < valBfLoading.eam & valBfLoading.eam <= 0.5 & valBfLoading.ebp <= valBfLoading.ebm & valBfLoading.ebm <= 0.5)
                    this.useRegionsOptimazation = true;
                else if (valBfLoading.eap == valBfLoading.eam & valBfLoading.ebp == valBfLoading.ebm & valBfLoading.eam == 0 & valBfLoading.ebm == 0)
                {
                    this.useRegionsOptimazation = true;
                }
                else if ( (valBfLoading.eap < valBfLoading.eam & valBfLoading.eam > 0.5) | (valBfLoading.ebp < valBfLoading.ebm & valBfLoading.ebm > 0.5))
                {
                    this.useRegionsOptimazation = true;
                }
                else
                {
                    this.useRegionsOptimazation = false;
                    return;
                }

                CalcHaHbH.CalculationRegionMark HLowLimit = new CalcHaHbH.CalculationRegionMark();
                HLowLimit.MarkType = CalcHaHbH.RegionMarkType.MarkLowLimit;
                // Fixed low bound H = 10, key 10.
                HLowLimit.MarkValueDbl = 10;
                HLowLimit.MarkValueInt = 10;
                HLowLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                this.HCalcRegions.Add(HLowLimit.MarkValueInt, HLowLimit);
                double marklowlimit = 0;
                CalcHaHbH.CalculationRegionMark HigherLimit;
                if (valBfLoading.eap > 0.0)
                {
                    // Example: e + er + thermal strain = 0.15 gives sqrt(0.9) ≈ 0.949, so with w 1
                    // and S 1000 the mark is H ≈ 5000/0.949 ≈ 5270.
                    marklowlimit = 6 * (valBfLoading.eap + this.er +
                        this.condVal.outerStrand.CTE * (this.TC - this.condVal.TR_RefT));
                    // A strain sum of 0 or less has no real H, so that mark is skipped.
                    if (marklowlimit > 0)
                    {
                        marklowlimit = 5 * this.condVal.Sspan * this.effectiveWeightForCalc/ Math.Sqrt(marklowlimit);
                        HigherLimit = new CalcHaHbH.CalculationRegionMark();
                        HigherLimit.MarkValueDbl = marklowlimit;
                        HigherLimit.MarkValueInt = Convert.ToInt64(HigherLimit.MarkValueDbl);
                        HigherLimit.MarkType = CalcHaHbH.RegionMarkType.OuterHa;
                        HigherLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                        HigherLimit.HLessAlgoForA = CalcHaHbH.HaAlgorithmType.Hae;
                        HigherLimit.HMoreAlgoForA = CalcHaHbH.HaAlgorithmType.Ha0;
                        this.HCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);
                    }
                }
                if (valBfLoading.ebp > 0.0)
                {
                    marklowlimit = 6 * (valBfLoading.ebp + this.er +
                        this.condVal.coreStrand.CTE * (this.TC - this.condVal.TR_RefT));
                    if (marklowlimit > 0)
                    {
                        marklowlimit = 5 * this.condVal.Sspan * this.effectiveWeightForCalc / Math.Sqrt(marklowlimit);
                        long tempLong = Convert.ToInt64(marklowlimit);
                        // Marks that round to the same integer H merge. A core mark landing on a
                        // mark of another type turns that mark into BothHaHb.
                        if (this.HCalcRegions.ContainsKey(tempLong))
                        {
                            HigherLimit = HCalcRegions[tempLong];
                            if (HigherLimit.MarkType != CalcHaHbH.RegionMarkType.CoreHb) HigherLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;
                        }
                        else
                        {
                            HigherLimit = new CalcHaHbH.CalculationRegionMark();
                            HigherLimit.MarkValueInt = tempLong;
                            HigherLimit.MarkType = CalcHaHbH.RegionMarkType.CoreHb;
                            this.HCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);
                        }
                        HigherLimit.MarkValueDbl = marklowlimit;
                        HigherLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                        HigherLimit.HLessAlgoForB = CalcHaHbH.HbAlgorithmType.Hbe;
                        HigherLimit.HMoreAlgoForB = CalcHaHbH.HbAlgorithmType.Hb0;
                    }
                }
                // eam marks are added only when 0 < eam < 0.5. At or above 0.5 the polynomial
                // piece is already replaced by the extension line.
                if (valBfLoading.eam > 0.0 && valBfLoading.eam < 0.5)
                {
                    marklowlimit = 6 * (valBfLoading.eam + this.er +
                       this.condVal.outerStrand.CTE * (this.TC - this.condVal.TR_RefT));
                    if (marklowlimit > 0)
                    {
                        marklowlimit = 5 * condVal.Sspan * effectiveWeightForCalc / Math.Sqrt(marklowlimit);
                        long tempLong = Convert.ToInt64(marklowlimit);
                        if (this.HCalcRegions.ContainsKey(tempLong))
                        {
                            HigherLimit = this.HCalcRegions[tempLong];
                            if (HigherLimit.MarkType != CalcHaHbH.RegionMarkType.OuterHa) HigherLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;
                        }
                        else
                        {
                            HigherLimit = new CalcHaHbH.CalculationRegionMark();
                            HigherLimit.MarkValueInt = tempLong;
                            HigherLimit.MarkType = CalcHaHbH.RegionMarkType.OuterHa;
                            this.HCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);
                        }
                        HigherLimit.MarkValueDbl = marklowlimit;
                        HigherLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                        HigherLimit.HLessAlgoForA = CalcHaHbH.HaAlgorithmType.Hap;
                        HigherLimit.HMoreAlgoForA = CalcHaHbH.HaAlgorithmType.Hae;
                    }
                }
                if (valBfLoading.ebm > 0.0 && valBfLoading.ebm < 0.5)
                {
                    marklowlimit = 6 * (valBfLoading.ebm + this.er +
                     this.condVal.coreStrand.CTE * (this.TC - this.condVal.TR_RefT));
                    if (marklowlimit > 0)
                    {
                        marklowlimit = 5 * condVal.Sspan * effectiveWeightForCalc / Math.Sqrt(marklowlimit);
                        long tempLong = Convert.ToInt64(marklowlimit);
                        if (this.HCalcRegions.ContainsKey(tempLong))
                        {
                            HigherLimit = this.HCalcRegions[tempLong];
                            if (HigherLimit.MarkType != CalcHaHbH.RegionMarkType.CoreHb) HigherLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;
                        }
                        else
                        {
                            HigherLimit = new CalcHaHbH.CalculationRegionMark();
                            HigherLimit.MarkValueInt = tempLong;
                            HigherLimit.MarkType = CalcHaHbH.RegionMarkType.CoreHb;
                            this.HCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);

                        }
                        HigherLimit.MarkValueDbl = marklowlimit;
                        HigherLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                        HigherLimit.HLessAlgoForB = CalcHaHbH.HbAlgorithmType.Hbp;
                        HigherLimit.HMoreAlgoForB = CalcHaHbH.HbAlgorithmType.Hbe;
                    }
                }

                // The 0.5 boundaries depend only on er and temperature, not on history, and are
                // added whenever the strain sum is positive.
                marklowlimit = 6 * (0.5 + this.er +
                   this.condVal.outerStrand.CTE * (this.TC - this.condVal.TR_RefT));
                if (marklowlimit > 0)
                {
                    marklowlimit = 5 * condVal.Sspan * effectiveWeightForCalc / Math.Sqrt(marklowlimit);
                    long tempLong = Convert.ToInt64(marklowlimit);
                    if (this.HCalcRegions.ContainsKey(tempLong))
                    {
                        HigherLimit = HCalcRegions[tempLong];
                        if (HigherLimit.MarkType != CalcHaHbH.RegionMarkType.OuterHa) HigherLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;

                    }
                    else
                    {
                        HigherLimit = new CalcHaHbH.CalculationRegionMark();
                        HigherLimit.MarkValueInt = tempLong;
                        HigherLimit.MarkType = CalcHaHbH.RegionMarkType.OuterHa;
                        this.HCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);
                    }
                    HigherLimit.MarkValueDbl = marklowlimit;
                    HigherLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                    HigherLimit.HLessAlgoForA = CalcHaHbH.HaAlgorithmType.Ha5;
                    HigherLimit.HMoreAlgoForA = CalcHaHbH.HaAlgorithmType.Hap;
                }

                marklowlimit = 6 * (0.5 + this.er +
                   this.condVal.coreStrand.CTE * (this.TC - this.condVal.TR_RefT));
                if (marklowlimit > 0)
                {
                    marklowlimit = 5 * condVal.Sspan * effectiveWeightForCalc / Math.Sqrt(marklowlimit);
                    long tempLong = Convert.ToInt64(marklowlimit);
                    if (this.HCalcRegions.ContainsKey(tempLong))
                    {
                        HigherLimit = HCalcRegions[tempLong];
                        if (HigherLimit.MarkType != CalcHaHbH.RegionMarkType.CoreHb) HigherLimit.MarkType = CalcHaHbH.RegionMarkType.BothHaHb;
                    }
                    else
                    {
                        HigherLimit = new CalcHaHbH.CalculationRegionMark();
                        HigherLimit.MarkValueInt = tempLong;
                        HigherLimit.MarkType = CalcHaHbH.RegionMarkType.CoreHb;
                        this.HCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);

                    }
                    HigherLimit.MarkValueDbl = marklowlimit;
                    HigherLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                    HigherLimit.HLessAlgoForB = CalcHaHbH.HbAlgorithmType.Hb5;
                    HigherLimit.HMoreAlgoForB = CalcHaHbH.HbAlgorithmType.Hbp;
                }

                // Top mark at twice RTSUltimateTension. Newton steps above it are pulled back
                // halfway.
                marklowlimit = 2 * this.condVal.RTSUltimateTension;
                CalcHaHbH.CalculationRegionMark higherlimitinRTS = new CalcHaHbH.CalculationRegionMark();
                long tempLongRts = Convert.ToInt64(marklowlimit);
                higherlimitinRTS.MarkValueInt = Convert.ToInt64(tempLongRts);
                higherlimitinRTS.MarkValueDbl = marklowlimit;
                higherlimitinRTS.MarkType = CalcHaHbH.RegionMarkType.EaEbPostiveLimit;
                higherlimitinRTS.VarType = CalcHaHbH.VariableMarkType.HisVariable;

                this.HCalcRegions.Add(higherlimitinRTS.MarkValueInt, higherlimitinRTS);
                HRegionSort(this.HCalcRegions);

            }

            public override void dumpResults()
            {
                base.dumpResults();
                if (!this.useRegionsOptimazation) return;
                IList<long> regionKeyList = this.HCalcRegions.Keys;
                for (int index = 0; index < regionKeyList.Count; index++)
                {
                    long key = regionKeyList[index];

                }
            }

            /// <summary>
            /// sets the strains before loading from the previous case
            /// </summary>
            /// <param name="pastStrainVal"></param>
            public virtual void InitBeforeLoadCondition(CalcHaHbH.StrainLoadingValue pastStrainVal)
            {
                this.valBfLoading.eap = pastStrainVal.eap;
                this.valBfLoading.eam = pastStrainVal.eam;
                this.valBfLoading.ebp = pastStrainVal.ebp;
                this.valBfLoading.ebm = pastStrainVal.ebm;
            }

            /// <summary>
            /// dHalb/dH at fixed TC. Since er and thermal strain do not change with H, dea/dH
            /// equals d(eS)/dH = X6, and each piece's slope in ea is multiplied by X6. X6 is
            /// negative for positive H and w, because sinh x &lt; x*cosh x.
            /// </summary>
            protected double HalbGradientH()
            {
                double retGradient = 0;
                double effectiveDistanceForCalc = this.effectiveWeightForCalc * condVal.Sspan;
                double X1 = effectiveDistanceForCalc / (2 * H);
                double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                double X5 =  SinhDistLoadRatio / (Math.Sqrt(Math.Pow( this.condVal.Sspan, 2) + Math.Pow( this.condVal.Sinclination, 2)) * Math.Sqrt(Math.Pow(this.condVal.Sinclination, 2) + Math.Pow(SinhDistLoadRatio, 2)));
                double X6 = X5 * (200 / effectiveWeightForCalc * Math.Sinh(X1) -100*condVal.Sspan/H*Math.Cosh(X1));
                if (this.ea > 0.5 && this.ea > this.valBfLoading.eam)
                    retGradient = this.condVal.AConductorArea * (this.condVal.outerStrand.a6 * X6);
                else if (this.valBfLoading.eam < this.ea && this.ea <= 0.5)
                    retGradient = this.condVal.AConductorArea * (
                      this.condVal.outerStrand.a1 * X6 + 2 * this.condVal.outerStrand.a2 * ea*X6 +
                      3 * this.condVal.outerStrand.a3 * Math.Pow(this.ea, 2) * X6 + 4 * this.condVal.outerStrand.a4 * Math.Pow(this.ea, 3) * X6
                      );
                else if (this.ea > this.valBfLoading.eap && this.ea <= this.valBfLoading.eam)
                    retGradient = this.condVal.AConductorArea * this.condVal.outerStrand.EfinalModulusElasticity * X6;
                else
                {
                    // Slack: zero slope, with a log call.
                    CalcHaHbH.PrintLoggin(" HalbGradientH direvitive = 0");
                    retGradient = 0;
                }
                return retGradient;

            }

            /// <summary>
            /// Core counterpart; deb/dH is also X6 at fixed TC.
            /// </summary>
            protected double HblbGradientH()
            {
                double retGradient = 0;
                if (this.condVal.coreStrand.EfinalModulusElasticity <= 1) return retGradient;

                double effectiveDistanceForCalc = this.effectiveWeightForCalc * condVal.Sspan;
                double X1 = effectiveDistanceForCalc / (2 * H);
                double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                double Scost1 = Math.Sqrt(Math.Pow(this.condVal.Sspan,2) + Math.Pow(this.condVal.Sinclination,2));
                double Scost2 = Math.Sqrt(Math.Pow(this.condVal.Sinclination, 2) + Math.Pow(SinhDistLoadRatio,2));
                double X5 = SinhDistLoadRatio / (Scost1 * Scost2);
                double X6 = X5 * (200 / effectiveWeightForCalc * Math.Sinh(X1) - 100 * condVal.Sspan / H * Math.Cosh(X1));

                if (this.eb > 0.5 && this.eb > this.valBfLoading.ebm)//b6 = b1+b2+0.75*b3+0.5*b4
                {
                    retGradient = this.condVal.AConductorArea * (
                                this.condVal.coreStrand.b6 * X6);
                }
                else if (this.valBfLoading.ebm < this.eb && this.eb <= 0.5 && this.valBfLoading.ebm < 0.5)
                    retGradient = this.condVal.AConductorArea * (
                      this.condVal.coreStrand.b1 * X6 +
                      2 * this.condVal.coreStrand.b2 * this.eb * X6 +
                      3 * this.condVal.coreStrand.b3 * Math.Pow(this.eb, 2) * X6 +
                      4 * this.condVal.coreStrand.b4 * Math.Pow(this.eb, 3) * X6
                      );
                else if (this.eb > this.valBfLoading.ebp && this.eb <= this.valBfLoading.ebm)
                    retGradient = this.condVal.AConductorArea * this.condVal.coreStrand.EfinalModulusElasticity * X6;
                else
                {
                     retGradient = 0;
                }

                return retGradient;
            }

            /// <summary>
            /// Residual with TC fixed and H the unknown.
            /// </summary>
            protected double HaPlusHbMinusH()
            {
                this.Halb = CalcHaHbH.HalbCalc(this.condVal, this.effectiveWeightForCalc, this);
                this.Hblb = CalcHaHbH.HblbCalc(this.condVal, this.effectiveWeightForCalc, this);
                return (this.Halb + this.Hblb - this.H);
            }

            protected double HaPlusHbMinusHGradientH()
            {
                double hAgradientH = this.HalbGradientH();

                double hBgradientH = this.HblbGradientH();

                // The -1 comes from the -H term.
                double retgradient =  hAgradientH + hBgradientH - 1;
                return retgradient;

            }

            /// <summary>
            /// Bisection on H. On success it also records sag, and TargetConvergence keeps the
            /// signed residual.
            /// </summary>
            private bool BisectSagAtGivenT()
            {
                if (this.bisectPairs.pMark.MarkValue == double.MaxValue | this.bisectPairs.nMark.MarkValue == double.MinValue)
                {
                    return (false);
                }
                else
                {
                    double lastMark;
                    double Htemp;
                    bool found = false;

                    int trackEscape = 100 * Math.Max(this.MaxIteration, 20);
                    int tempTrack = trackEscape;
                    while (!found)
                    {
                        lastMark = (this.bisectPairs.pMark.MarkValue + this.bisectPairs.nMark.MarkValue) / 2.0;
                        this.H = lastMark;
                        Htemp = this.HaPlusHbMinusH();
                        if (Math.Abs(Htemp) <= CalcHaHbH.Convergence)
                        {
                            this.bisectPairs.shrinkAndUpdateBisectMark(this.H, Htemp);
                            this.LoadAfterValueAfterScuccessCalc();
                            this.Sag = CalcHaHbH.DoCalcSagFt(this);
                            this.TargetConvergence = Htemp;
                            found = true;
                            break;
                        }
                        tempTrack -= 1;
                        if (tempTrack <= 0)
                        {
                            break;
                        }
                        this.bisectPairs.shrinkAndUpdateBisectMark(this.H, Htemp);
                    }
                    return (found);
                }
            }


            /// <summary>
            /// Newton on H from the H in the field. Above the top mark, H becomes the midpoint of
            /// the proposed step and that mark (a step to 50000 with top 30000 gives 40000). Below
            /// the lowest mark, H becomes the midpoint of the current H and that mark.
            /// </summary>
            private bool OneSeedCalcNewton()// Newton Method for H, H constraint equation: fx = H1+H2-H= Ox10, Ox10 == zero
            {
                double HTemp;

                HTemp = this.HaPlusHbMinusH();

                this.bisectPairs.updateMark(this.H, HTemp);

                double hPrimeGradient = this.HaPlusHbMinusHGradientH();

                double nextSeed = this.H - HTemp / hPrimeGradient;

                for (int index= 0; index < Math.Max(this.MaxIteration,20); index++ )
                {
                    if (Math.Abs(HTemp) <= CalcHaHbH.Convergence)
                    {
                        break;
                    }
                    // With no marks there is nothing to clamp against, so the run stops after the
                    // first evaluation.
                    if (this.HCalcRegions.Count == 0)
                    {
                        break;
                    }
                    if (nextSeed > this.HCalcRegions.Last().Value.MarkValueDbl) this.H = (nextSeed + this.HCalcRegions.Last().Value.MarkValueDbl) / 2.0;
                    else
                    {
                        if (nextSeed < this.HCalcRegions.First().Value.MarkValueDbl) this.H = (this.H + this.HCalcRegions.First().Value.MarkValueDbl) / 2.0;
                        else
                         this.H = nextSeed;
                    }

                    HTemp = this.HaPlusHbMinusH();

                    this.bisectPairs.updateMark(this.H, HTemp);

                    hPrimeGradient = this.HaPlusHbMinusHGradientH();

                    // A zero slope means both strands are slack at this H, so the residual is
                    // simply -H and the run stops.
                    if (hPrimeGradient != 0) nextSeed = this.H - HTemp / hPrimeGradient;
                    else
                    {
                        break;
                    }
                }
                if (Math.Abs(HTemp) <= CalcHaHbH.Convergence)
                {
                    this.LoadAfterValueAfterScuccessCalc();
                    this.Sag = CalcHaHbH.DoCalcSagFt(this);
                    this.TargetConvergence = HTemp;

                    return (true);
                } else
                {
                    this.TargetConvergence = HTemp;
                    return (false);
                }
            }


            /// <summary>
            /// Finds H and from it sag for the case's TC, weight, er and history. The region path
            /// tries seeds in key order, then bisection. The no-region path runs one Newton from
            /// the current H and marks failure with H and Sag -100; when the region path fails, H
            /// keeps the last value tried and Sag is left unchanged.
            /// </summary>
            public void DoCalcSagAtGivenT()
            {
                this.bisectPairs.clear();
                this.InitHCalculationRegions();
                if (!this.useRegionsOptimazation)
                {
                    if (!this.OneSeedCalcNewton())
                    {
                        this.H = -100;
                        this.Sag = -100;
                    }
                    this.dumpResults();
                }
                else
                {
                    IList<long> regionKeyList = this.HCalcRegions.Keys;
                    int index = 0;
                    bool foundH = false;
                    for (; index < regionKeyList.Count; index++)
                    {
                        long key = regionKeyList[index];
                        if (index > 0)
                        {
                            this.H = this.HCalcRegions[key].RegionLessVarValueSeed;
                            if (this.OneSeedCalcNewton())
                            {
                                this.HCalcRegions[key].RegionLessCalcResult = true;
                                foundH = true;
                                this.HCalcRegions[key].RegionLessTargetValueReached  = this.TargetConvergence;
                                break;
                            }
                            else
                            {
                                this.HCalcRegions[key].RegionLessCalcResult = false;
                                this.HCalcRegions[key].RegionLessTargetValueReached = this.TargetConvergence;
                            }
                        }
                        if (index != regionKeyList.Count - 1)
                        {
                            this.H = this.HCalcRegions[key].RegionMoreVarValueSeed;
                            if (this.OneSeedCalcNewton())
                            {
                                this.HCalcRegions[key].RegionMoreCalcResult = true;
                                foundH = true;
                                this.HCalcRegions[key].RegionMoreTargetValueReached = this.TargetConvergence;
                                break;
                            }
                            else
                            {
                                this.HCalcRegions[key].RegionMoreCalcResult = false;
                                this.HCalcRegions[key].RegionMoreTargetValueReached = this.TargetConvergence;
                            }
                        }
                    } // end for (*RegionSeedIter)
                    if (!foundH) foundH = this.BisectSagAtGivenT();
                    this.dumpResults();
                }
            }
        }//end of public class SagAtGivenTCalc : AllCalculation

        /// <summary>
        /// the 10 year creep and N year creep calculation, casesymbol = crp10yr
        /// </summary>
        public class NYearCreepCalc : CalcHaHbH.SagAtGivenTCalc
        {
            public double year { get; set; }
            public bool useRegionsOptimazationCrp10Y;
            /// <summary>
            /// Creep histories: valAft10yrCreepLoading receives eap and ebp from the 10-year run,
            /// and valAftInitialInstallLoading holds the installation history passed to
            /// InitBeforeLoadCondition.
            /// </summary>
            public CalcHaHbH.StrainLoadingValue valBf10yrCreepLoading = new CalcHaHbH.StrainLoadingValue();
            public CalcHaHbH.StrainLoadingValue valAft10yrCreepLoading = new CalcHaHbH.StrainLoadingValue();
            public CalcHaHbH.StrainLoadingValue valAftInitialInstallLoading = new CalcHaHbH.StrainLoadingValue();
            /// <summary>
            /// A separate list from the base class's private HCalcRegions. The creep methods here
            /// use this one, while the inherited DoCalcSagAtGivenT uses the base class's list.
            /// </summary>
            private SortedList<long, CalcHaHbH.CalculationRegionMark> HCalcRegions = new SortedList<long, CalcHaHbH.CalculationRegionMark>();

            public SortedList<int, CalcHaHbH.StrainLoadingValue> NyrEamEbmList = new SortedList<int, CalcHaHbH.StrainLoadingValue>();

            public override void dumpResults()
            {
                base.dumpResults();
            }
            /// <summary>
            /// Builds up to two H marks with the base class's parabolic estimate at boundary strain
            /// 0.8: H = sqrt(25(S*w)^2/(6e)) = 5Sw/sqrt(6e), with e = 0.8 + er + thermal strain. A
            /// negative e is logged and gives no mark.
            /// </summary>
            public void InitHCalculationRegionsCrp10Y()
            {
                this.HCalcRegions.Clear();

                double marklowlimit = 0.8 + this.er + this.condVal.outerStrand.CTE * (this.TC - this.condVal.TR_RefT);
                CalcHaHbH.CalculationRegionMark HigherLimit;
                if(marklowlimit < 0)
                    CalcHaHbH.LoggerWriter.WriteLine("10 year creep no H for ea < 0.8: 0.8 + this.er{0} + this.condVal.outerStrand.CTE{1} * (this.TC{2} - this.condVal.TR_RefT{3})",this.er,this.condVal.outerStrand.CTE,this.TC,this.condVal.TR_RefT);
                else
                {
                    // Example: e 0.9, S 1000, w 1 gives 25e6/5.4 ≈ 4.63e6, whose root is ≈ 2152.
                    marklowlimit = 25 * Math.Pow((this.condVal.Sspan * this.effectiveWeightForCalc), 2) / (6 * marklowlimit);
                    marklowlimit = Math.Sqrt(marklowlimit);
                    HigherLimit = new CalcHaHbH.CalculationRegionMark();
                    HigherLimit.MarkType = CalcHaHbH.RegionMarkType.MarkLowLimit;
                    HigherLimit.MarkValueDbl = marklowlimit;
                    HigherLimit.MarkValueInt = Convert.ToInt64(HigherLimit.MarkValueDbl);
                    HigherLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                    this.HCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);
                }

                marklowlimit = 0.8 + this.er + this.condVal.coreStrand.CTE * (this.TC - this.condVal.TR_RefT);
                if (marklowlimit < 0)
                    CalcHaHbH.LoggerWriter.WriteLine("10 year creep no H for eb < 0.8: 0.8 + this.er{0} + this.condVal.coreStrand.CTE{1} * (this.TC{2} - this.condVal.TR_RefT{3})", this.er, this.condVal.coreStrand.CTE, this.TC, this.condVal.TR_RefT);
                else
                {
                    marklowlimit = 25 * Math.Pow((this.condVal.Sspan * this.effectiveWeightForCalc), 2) / (6 * marklowlimit);
                    marklowlimit = Math.Sqrt(marklowlimit);
                    HigherLimit = new CalcHaHbH.CalculationRegionMark();
                    HigherLimit.MarkType = CalcHaHbH.RegionMarkType.MarkLowLimit;
                    HigherLimit.MarkValueDbl = marklowlimit;
                    HigherLimit.MarkValueInt = Convert.ToInt64(HigherLimit.MarkValueDbl);
                    HigherLimit.VarType = CalcHaHbH.VariableMarkType.HisVariable;
                    // The core mark is added only if its rounded key is new, so the list holds at
                    // most two marks, or none if both sums were negative.
                    if(!this.HCalcRegions.ContainsKey(HigherLimit.MarkValueInt)) this.HCalcRegions.Add(HigherLimit.MarkValueInt, HigherLimit);
                }

            }

            /// <summary>
            /// We need an input condition for 10 year creep. it equals to case after initial install
            /// </summary>
            /// <param name="pastStrainVal"></param>
            public override void InitBeforeLoadCondition(CalcHaHbH.StrainLoadingValue pastStrainVal)
            {
                // The creep curve starts from an empty history; the installation history is kept
                // aside for the N-year scaling.
                this.valBfLoading.eap = 0;
                this.valBfLoading.eam = 0;
                this.valBfLoading.ebp = 0;
                this.valBfLoading.ebm = 0;

                this.valAftInitialInstallLoading.eap = pastStrainVal.eap;
                this.valAftInitialInstallLoading.eam = pastStrainVal.eam;
                this.valAftInitialInstallLoading.ebp = pastStrainVal.ebp;
                this.valAftInitialInstallLoading.ebm = pastStrainVal.ebm;

                this.valBf10yrCreepLoading.eap = 0;
                this.valBf10yrCreepLoading.eam = 0;
                this.valBf10yrCreepLoading.ebp = 0;
                this.valBf10yrCreepLoading.ebm = 0;
            }
            /// <summary>
            /// Outer tension from the creep polynomial c0..c4 at the ea given by eaCalc (TC and er
            /// as inputs), with no slack or elastic pieces. The result is stored in Hap.
            /// </summary>
            protected double HalbCalcCreep10YR()
            {
                double retH = 0;

                this.ea = CalcHaHbH.eaCalc( this.condVal, this.effectiveWeightForCalc, this);

                retH = this.condVal.AConductorArea * (
                            this.condVal.outerStrand.c0 +
                               this.condVal.outerStrand.c1 * this.ea +
                               this.condVal.outerStrand.c2 * Math.Pow(this.ea, 2) +
                               this.condVal.outerStrand.c3 * Math.Pow(this.ea, 3) +
                               this.condVal.outerStrand.c4 * Math.Pow(this.ea, 4)
                            );
                this.Hap = retH;
                return retH;
            }

            /// <summary>
            /// Core tension from the creep polynomial d0..d4 at eb, stored in Hbp. The core modulus
            /// is not checked here.
            /// </summary>
            protected double HblbCalcCreep10YR()
            {
                double retH = 0;

                this.eb = CalcHaHbH.ebCalc( this.condVal, this.effectiveWeightForCalc, this);

                retH = this.condVal.AConductorArea * (
                            this.condVal.coreStrand.d0 +
                               this.condVal.coreStrand.d1 * this.eb +
                               this.condVal.coreStrand.d2 * Math.Pow(this.eb, 2) +
                               this.condVal.coreStrand.d3 * Math.Pow(this.eb, 3) +
                               this.condVal.coreStrand.d4 * Math.Pow(this.eb, 4)
                            );
                this.Hbp = retH;
                return retH;
            }


            /// <summary>
            /// dHalb/dH on the creep curve: polynomial slope in ea times X6 = d(eS)/dH, as in the
            /// base gradients.
            /// </summary>
            protected double HalbGradientHCreep10YR()
            {
                double retGradient = 0;
                double effectiveDistanceForCalc = this.effectiveWeightForCalc * condVal.Sspan;
                double X1 = effectiveDistanceForCalc / (2 * H);
                double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                double X5 = SinhDistLoadRatio / (Math.Sqrt(Math.Pow(this.condVal.Sspan, 2) + Math.Pow(this.condVal.Sinclination, 2)) * Math.Sqrt(Math.Pow(this.condVal.Sinclination, 2) + Math.Pow(SinhDistLoadRatio, 2)));
                double X6 = X5 * (200 / effectiveWeightForCalc * Math.Sinh(X1) - 100 * condVal.Sspan / H * Math.Cosh(X1));

                retGradient = this.condVal.AConductorArea * (
              this.condVal.outerStrand.c1 * X6 + 2 * this.condVal.outerStrand.c2 * ea * X6 +
              3 * this.condVal.outerStrand.c3 * Math.Pow(this.ea, 2) * X6 + 4 * this.condVal.outerStrand.c4 * Math.Pow(this.ea, 3) * X6
              );
                return retGradient;

            }

            /// <summary>
            /// Core creep slope in H, with deb/dH = X6 at fixed TC.
            /// </summary>
            protected double HblbGradientHCreep10YR()
            {
                double retGradient = 0;
                double effectiveDistanceForCalc = this.effectiveWeightForCalc * condVal.Sspan;
                double X1 = effectiveDistanceForCalc / (2 * H);
                double SinhDistLoadRatio = 2 * this.H / effectiveWeightForCalc * Math.Sinh(X1);
                double X5 = SinhDistLoadRatio / (Math.Sqrt(Math.Pow(this.condVal.Sspan, 2) + Math.Pow(this.condVal.Sinclination, 2)) * Math.Sqrt(Math.Pow(this.condVal.Sinclination, 2) + Math.Pow(SinhDistLoadRatio, 2)));
                double X6 = X5 * (200 / effectiveWeightForCalc * Math.Sinh(X1) - 100 * condVal.Sspan / H * Math.Cosh(X1));

                retGradient = this.condVal.AConductorArea * (
              this.condVal.coreStrand.d1 * X6 + 2 * this.condVal.coreStrand.d2 * eb * X6 +
              3 * this.condVal.coreStrand.d3 * Math.Pow(this.eb, 2) * X6 + 4 * this.condVal.coreStrand.d4 * Math.Pow(this.eb, 3) * X6
              );
                return retGradient;
            }

            protected double HaPlusHbMinusHCrp10Y()
            {
                this.Halb = this.HalbCalcCreep10YR();
                this.Hblb = this.HblbCalcCreep10YR();
                return (this.Halb + this.Hblb - this.H);
            }

            protected double HaPlusHbMinusHGradientHCrp10Y()
            {
                double hAgradientH = this.HalbGradientHCreep10YR();
                double hBgradientH = this.HblbGradientHCreep10YR();

                return (hAgradientH + hBgradientH - 1.0);
            }

            /// <summary>
            /// Solves the 10-year creep case by Newton on H from the highest creep mark. A step
            /// below that mark is replaced by the mark plus 1000 per iteration index, capped at
            /// RTSUltimateTension (index 0 retries the mark, index 3 uses mark + 3000). On success
            /// eap and ebp are stored for the N-year runs; on failure Sag is -1.
            /// </summary>
            public void do10YearCreep()
            {
                this.bisectPairs.clear();
                this.InitHCalculationRegionsCrp10Y();
                // Last() throws InvalidOperationException when no mark was built.
                CalcHaHbH.CalculationRegionMark rgnNfo = this.HCalcRegions.Last().Value;
                this.H = rgnNfo.MarkValueDbl;
                double htemp = this.HaPlusHbMinusHCrp10Y();
                this.bisectPairs.updateMark(this.H, htemp);
                double hPrimeGradient =  this.HaPlusHbMinusHGradientHCrp10Y();
                // The starting point also enters the bisection bracket, although this method never
                // bisects.
                double nextSeed = this.H - htemp / hPrimeGradient;

                for (int index = 0; index < Math.Max(this.MaxIteration, 20); index++)
                {
                    this.dumpResults();
                    if (Math.Abs(htemp) <= CalcHaHbH.Convergence)
                    {
                        break;
                    }
                    if(nextSeed < rgnNfo.MarkValueDbl ) this.H = Math.Min(rgnNfo.MarkValueDbl +index*1000, this.condVal.RTSUltimateTension);
                    else
                       this.H = nextSeed;
                    htemp = this.HaPlusHbMinusHCrp10Y();
                    this.bisectPairs.updateMark(this.H, htemp);
                    hPrimeGradient = this.HaPlusHbMinusHGradientHCrp10Y();
                    nextSeed = this.H - htemp / hPrimeGradient;
                }
                if (Math.Abs(htemp) <= CalcHaHbH.Convergence)
                {
                    this.LoadAfterValueAfterScuccessCalc();
                    this.Sag = CalcHaHbH.DoCalcSagFt(this);
                    this.TargetConvergence = Math.Abs(htemp);
                    // Only the slack strains are kept; doNYearCreep derives eam and ebm itself.
                    this.valAft10yrCreepLoading.eap = this.valAftLoading.eap;
                    this.valAft10yrCreepLoading.ebp = this.valAftLoading.ebp;
                    this.dumpResults();
                } else
                {
                    this.TargetConvergence = htemp;
                    this.Sag = -1;
                }
            }

            /// <summary>
            /// Scales the creep-induced slack strain by (A*y)^b, adds it to the installation
            /// values, refines eam and ebm with determineamebm, then runs the sag solve at the
            /// case's TC. Example: A 0.1, y 30, b 0.5 gives factor ≈ 1.732, so 10-year eap 0.08 and
            /// installation 0.02 give ≈ 0.124; when A*y is 1 the factor is 1 for any b.
            /// </summary>
            public void doNYearCreep(int y, double A, double b)
            {
                this.valBfLoading.eap = Math.Pow(A*Convert.ToDouble( y), b) * (this.valAft10yrCreepLoading.eap - this.valAftInitialInstallLoading.eap) + this.valAftInitialInstallLoading.eap;
                // eam starts equal to eap so that determineamebm, which leaves eam alone when it
                // finds no root in range, falls back to the slack strain.
                this.valBfLoading.eam = this.valBfLoading.eap;
                this.valBfLoading.ebp = Math.Pow(A*Convert.ToDouble( y), b) * (this.valAft10yrCreepLoading.ebp - this.valAftInitialInstallLoading.ebp) + this.valAftInitialInstallLoading.ebp;
                this.valBfLoading.ebm = this.valBfLoading.ebp;
                this.determineamebm(this.valBfLoading);
                this.DoCalcSagAtGivenT();
            }

            /// <summary>
            /// Same scaling, but added to the given weather case's slack strains instead of the
            /// installation values.
            /// </summary>
            public void doNYearCreepAfterExtrmWeather(int y, double A, double b, CalcHaHbH.StrainLoadingValue theExtrenWeatherCase)
            {
                this.valBfLoading.eap = Math.Pow(A * Convert.ToDouble(y), b) * (this.valAft10yrCreepLoading.eap - this.valAftInitialInstallLoading.eap) + theExtrenWeatherCase.eap;
                this.valBfLoading.eam = this.valBfLoading.eap;
                this.valBfLoading.ebp = Math.Pow(A * Convert.ToDouble(y), b) * (this.valAft10yrCreepLoading.ebp - this.valAftInitialInstallLoading.ebp) + theExtrenWeatherCase.ebp;
                this.valBfLoading.ebm = this.valBfLoading.ebp;
                this.determineamebm(this.valBfLoading);
                this.DoCalcSagAtGivenT();
            }

            /// <summary>
            /// Finds the maximum strain consistent with the slack strain eap: where the
            /// first-loading polynomial meets the elastic line E(e - eap). That gives a4 e^4 + a3
            /// e^3 + a2 e^2 + (a1 - E)e + (a0 + E*eap) = 0, with coefficients listed from the
            /// fourth-power term down to the constant.
            /// </summary>
            private void determineamebm(CalcHaHbH.StrainLoadingValue detEamEbmIn)
            {
                List<double> polynomialEquation = new List<double>();
                polynomialEquation.Add(this.condVal.outerStrand.a4);
                polynomialEquation.Add(this.condVal.outerStrand.a3);
                polynomialEquation.Add(this.condVal.outerStrand.a2);
                polynomialEquation.Add(this.condVal.outerStrand.a1 - this.condVal.outerStrand.EfinalModulusElasticity);
                polynomialEquation.Add(this.condVal.outerStrand.a0 + this.condVal.outerStrand.EfinalModulusElasticity * detEamEbmIn.eap);
                List<double> retSolution = SolveEquations.SolvePolynomialEquation(polynomialEquation);
                // With no roots eam becomes 0. With roots but none in [0, 1), eam keeps the value
                // the caller set; otherwise the first root in [0, 1), in the order returned, is
                // used.
                if (retSolution.Count == 0)
                {
                    detEamEbmIn.eam = 0;//no root in the solution
                }
                else
                {
                    for (int index = 0; index < retSolution.Count; index++)
                    {
                        if (retSolution[index] >= 0 && retSolution[index] < 1)
                        {
                            detEamEbmIn.eam = retSolution[index];
                            break;
                        }
                    }
                }

                // Same intersection for the core, using b0..b4, the core modulus and ebp, and the
                // same root choice for ebm.
                List<double> polynomialEquation2 = new List<double>();
                polynomialEquation2.Add(this.condVal.coreStrand.b4);
                polynomialEquation2.Add(this.condVal.coreStrand.b3);
                polynomialEquation2.Add(this.condVal.coreStrand.b2);
                polynomialEquation2.Add(this.condVal.coreStrand.b1 - this.condVal.coreStrand.EfinalModulusElasticity);
                polynomialEquation2.Add(this.condVal.coreStrand.b0 + this.condVal.coreStrand.EfinalModulusElasticity * detEamEbmIn.ebp);
                List<double> retSolution2 = SolveEquations.SolvePolynomialEquation(polynomialEquation2);
                if (retSolution2.Count == 0)
                {
                    detEamEbmIn.ebm = 0;//no root in the solution
                }
                else
                {
                    for (int index = 0; index < retSolution2.Count; index++)
                    {
                        if (retSolution2[index] >= 0 && retSolution2[index] < 1)
                        {
                            detEamEbmIn.ebm = retSolution2[index];
                            break;
                        }
                    }
                }
            }
        }//end public class NYearCreepCalc : SagAtGivenTCalc
    }
}
