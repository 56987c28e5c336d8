/*
 * Computes sag and tension for one overhead conductor across many load and temperature cases.
 * performCalc takes an ACCCSagCalc model and finds the conductor's row by name (cached in
 * condtrDataRow). It copies the row's properties into both the CalcHaHbH engine and the model,
 * then runs the cases in a fixed order. The initial installation runs first, optionally
 * auto-sagged over five weather criteria, because every later case reads theInitialInstallCalc's
 * er, H or after-load strains. Those later cases are stringing chart, after-load, knee point,
 * wind/ice, max-sag temperature, operating sags and creep. All cases reuse the same
 * sub-calculators, so each resets its inputs, runs, and copies results back through
 * copycalcToModel, which also keeps running maxima on the model.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlServerCe;
using System.IO;
using System.Data;
using System.Xml.Serialization;
// ALL Internal units: inch lb deg-c


namespace JalriMex
{
    /// <summary>
    /// Holds one run's working state as instance fields: the model being filled, the CalcHaHbH
    /// engine, the cached conductor row and the five weather criteria. Every perform* helper reads
    /// these fields, and only performCalc and performCalc_orig assign myModel, mySagCalculation and
    /// the criteria. So the public helpers depend on one of those two methods having run first, and
    /// two overlapping calls on one instance would overwrite each other's state.
    /// </summary>
    public class ACCCSagCalcController
    {

        /// <summary>
        /// The model passed to performCalc; every helper reads its inputs from it and writes its
        /// results back into it in place, so callers see results on the same object they passed in.
        /// </summary>
        ACCCSagCalc myModel;

        /// <summary>
        /// Created fresh for each run with the log writer; its sub-calculators
        /// (theInitialInstallCalc, theSagAtGivenTCalc, theKneePointCalc, theYearCreepCalc and
        /// others) keep their fields between calls, which is why every case below first sets er,
        /// effective weight, temperature and before-load strains before it runs.
        /// </summary>
        CalcHaHbH mySagCalculation;
        
        /// <summary>
        /// Built in the constructor from the application settings; only the SQL-based lookups
        /// (ConnecttoDB_save_table, ConnecttoDB_original and performCalc_orig) use it, while
        /// performCalc reads conductors from ConductorTable instead.
        /// </summary>
        SqlCeConnection coductorDB;

        /// <summary>
        /// Opened in append mode at the start of a run, handed to CalcHaHbH, and flushed and closed
        /// at the end of performCalc or performCalc_orig.
        /// </summary>
        StreamWriter LoggerWriter;
        /// <summary>
        /// First holds the output directory from the model and is then extended to the full path of
        /// this run's log file.
        /// </summary>
        private string LogFileOutFullPath;
        private string xmlFileOutFullPath;
        /// <summary>
        /// The five auto-sag criteria are rebuilt on each run; later cases (after-load, stringing
        /// chart, creep) call their weather cases' calculateEffectiveWindAndIceLoad, so they must
        /// be assigned before those cases run.
        /// </summary>
        private CalcHaHbH.AutoSagginCriteria installAutoSagCr;
        private CalcHaHbH.AutoSagginCriteria LowTempAutoSagCr;
        private CalcHaHbH.AutoSagginCriteria HighTempAutoSagCr;
        private CalcHaHbH.AutoSagginCriteria GustAutoSagCr;
        private CalcHaHbH.AutoSagginCriteria IceAutoSagCr;
        /// <summary>
        /// The conductor's data row, kept between runs; performCalc reloads it only when it is null
        /// or its name differs from the model's conductor name.
        /// </summary>
        private DataRow condtrDataRow;

        /// <summary>
        /// Filled by the caller before performCalc; ConnecttoDB filters it on the
        /// ConcantenatedConductorName column, so that column and the property columns read in
        /// performCalc must be present.
        /// </summary>
        public DataTable ConductorTable;

        /// <summary>
        /// Turns a fraction of rated tensile strength into a horizontal tension for the
        /// installation span, using the span and inclination from myModel.InstallCondition. A level
        /// span is solved with Newton's method and an inclined span by repeatedly halving an
        /// interval; both give up after about 100 passes and return the target tension instead of
        /// failing. It needs mySagCalculation.theConductor.RTSUltimateTension and myModel to be set
        /// first.
        /// </summary>
        public double convertTtlTesnToHrzn(double PcentOfRTSIn, double effetiveWeightIn)
        {
            // The percentage is a fraction, not a whole number: 0.2 with a 30000 lb rating gives a
            // target total tension of 6000 lb.
            double hIn = PcentOfRTSIn * this.mySagCalculation.theConductor.RTSUltimateTension;
            // The iteration starts from the target tension itself, since horizontal tension is
            // close to total tension for shallow sags.
            double h = hIn;
            double hNegLow;
            double hNegHigh;
            double hNegMid;
            
            // Checks whether the target is too low for the span: c2 goes negative when hIn is
            // below w·S/√2, for example w·S = 360 gives a threshold of about 254.6.
            double c2 = Math.Pow(hIn, 2) - Math.Pow(effetiveWeightIn * myModel.InstallCondition.Sspan, 2) / 2;

            // recovery for bad temperature condition
            if (c2 < 0)
            {
                // Lifts the target just above the threshold: with w·S = 360 the new hIn is sqrt(10
                // + 64800) ≈ 254.6; h still starts from the unadjusted value.
                c2 = 10.0 + Math.Pow(effetiveWeightIn * myModel.InstallCondition.Sspan, 2) / 2;
                hIn = Math.Sqrt(c2);
            }

            // A zero inclination selects the level-span Newton solve; any other value, including
            // negative, takes the bracketing branch.
            if (myModel.InstallCondition.Sincline == 0)
            {
                // Here hNegHigh holds the previous iterate; starting it at 0 makes the first
                // difference equal to h, so the loop runs at least once for any non-zero h.
                hNegHigh = 0;

                int cnt1 = 0;
                // Stops when two successive iterates differ by 0.0001 or less.
                while (Math.Abs(h - hNegHigh) > 0.0001)
                {
                    // The counter is compared before it is incremented, so the return happens on
                    // the 102nd pass.
                    if (cnt1++ > 100)
                    {
                        return hIn; // rather than no response just return the input as calculated from TTLTension pCent
                    }
                    hNegHigh = h;
                    // c2 is reused as the catenary argument a = w·S/(2h); example with w = 0.1, S
                    // = 3600 and h = 6000 gives a = 0.03.
                    c2 = effetiveWeightIn * myModel.InstallCondition.Sspan / (2 * h);
                    // Residual of h·cosh(a) = T; for the example, 6000·cosh(0.03) − 6000 ≈ 2.7.
                    double num = h * Math.Cosh(c2) - hIn; // h*Cosh(wL/2h) - T;
                    // Derivative of h·cosh(w·S/2h) with respect to h; for a = 0.03 it is about
                    // 0.99955, so the next h is 6000 − 2.7/0.99955 ≈ 5997.3.
                    double den = Math.Cosh(c2) - c2 * Math.Sinh(c2);
                    // A zero derivative would divide by zero, so the step is replaced by either an
                    // early exit or a nudge of h by one.
                    if (den != 0)
                        h = h - num / den;
                    else
                    {
                        // Accepts h when the residual is already within the loop tolerance even
                        // though the derivative vanished.
                        if (Math.Abs(num) < 0.0001)
                        {
                            return h; //very odd condition but just let it get out
                        }
                        else
                            h += 1.0; //alter it a bit -- for div by 0
                    }
                }
            }
            else
            {
                // Bracketing starts with h at the target tension as the upper end and hNegHigh at
                // 100 as the lower end; the midpoint of 6000 and 100 is 3050.
                h = hIn;
                hNegHigh = 100;
                hNegMid = (h + hNegHigh) / 2;
                // w·S is the same for every pass, so it is computed once.
                double wtimesSpan = effetiveWeightIn * myModel.InstallCondition.Sspan;
                double c1h;
                double c1low;
                double c1mid;
                double fh;
                double flow;
                double fmid;
                int cnt1 = 0;
                // Each pass evaluates the inclined-span residual x·cosh(w·S/2x +
                // arsinh(0.5·Sincline / ((x/w)·sinh(w·S/2x)))) − hIn at both ends and the
                // midpoint.
                do
                {
                    // These three values are the w·S/(2x) arguments at the upper end, the lower
                    // end and the midpoint.
                    c1h = wtimesSpan / (2.0 * h);
                    c1low = wtimesSpan / (2.0 * hNegHigh);
                    c1mid = wtimesSpan / (2.0 * hNegMid);
                    fh = h * Math.Cosh(c1h + CalcHaHbH.arsinh(0.5 * myModel.InstallCondition.Sincline / (h / effetiveWeightIn * Math.Sinh(c1h)))) - hIn;
                    flow = hNegHigh * Math.Cosh(c1low + CalcHaHbH.arsinh(0.5 * myModel.InstallCondition.Sincline / (hNegHigh / effetiveWeightIn * Math.Sinh(c1low)))) - hIn;
                    fmid = hNegMid * Math.Cosh(c1mid + CalcHaHbH.arsinh(0.5 * myModel.InstallCondition.Sincline / (hNegMid / effetiveWeightIn * Math.Sinh(c1mid)))) - hIn;
                    // Opposite signs at the two ends mean the root is inside; the midpoint sign
                    // then decides which half keeps it.
                    if (Math.Sign(flow) * Math.Sign(fh) < 0)
                    {
                        // flow is neg
                        if (Math.Sign(flow) * Math.Sign(fmid) < 0)
                            h = hNegMid;
                        else
                            hNegHigh = hNegMid;
                    }
                    else if (Math.Sign(flow) * Math.Sign(fh) > 0)
                    { // not a root zero or pos
                        // When both ends share a sign, both branches raise the lower end to the
                        // midpoint, so the interval keeps shrinking toward h.
                        if (Math.Sign(fh) * Math.Sign(fmid) < 0)
                        {
                            hNegHigh = hNegMid;
                        }
                        else
                        {
                            hNegHigh = hNegMid;
                            //let the algo go on; we want a -ve low point
                        }
                    }
                    else // somewhere at fh == 0
                    {
                        // A zero product means one end is an exact root: fh zero keeps h,
                        // otherwise the lower end is the root and is returned.
                        if (Math.Sign(fh) == 0)
                        {
                            break; // exactly right
                        }
                        h = hNegHigh;
                        break;
                    }

                    // Same cap as the level branch: after about 100 passes the (possibly adjusted)
                    // target tension is returned.
                    if (cnt1++ > 100)
                    {
                        return hIn; // return what is given rather than no response
                    }
                    // The midpoint is recomputed from the updated ends; the loop exit test uses fh
                    // from the start of this pass.
                    hNegMid = (h + hNegHigh) / 2.0;
                }
                while (Math.Abs(fh) > 0.0001);

            }
            // Result is the horizontal tension that the initial installation calculation starts
            // from.
            return h;
        }

        /// <summary>
        /// Only creates the SQL Server Compact connection object; the data adapters open and close
        /// it themselves when Fill runs.
        /// </summary>
        public ACCCSagCalcController()
        {
            coductorDB = new SqlCeConnection(Properties.Settings.Default.SagConductorCEDBConnectionString);
            
        }

        /// <summary>
        /// Runs the knee-point calculation from the initial installation's after-load strain state
        /// and stores the result on KneePointAfterInitialInstallation; does nothing when that entry
        /// is null or its Iteration is zero or negative. It reads theInitialInstallCalc, so it must
        /// run after the initial installation has been settled in performCalc.
        /// </summary>
        public void performKneePointAftInstallConditionCalc()
        {
            if (myModel.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation != null && myModel.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation.Iteration > 0)
            {
                // knee poin aft condition should run only after sag at given temperature converged

                // it should be run after the after load calc
                mySagCalculation.theKneePointCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                // er and bare conductor weight are carried over from the initial installation so
                // the knee point uses the same reference strain and an unloaded wire.
                mySagCalculation.theKneePointCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theKneePointCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight;

                // Written before copycalcToModel so the weight is recorded even when the
                // calculation does not converge, because copycalcToModel only writes it on
                // convergence.
                myModel.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation.effectiveWeight.Value = mySagCalculation.theKneePointCalc.effectiveWeightForCalc;
                //   Having converged for initial case for wi force reduction it should relate to the initial install temperature case since we are talkng of decrease in tension
                mySagCalculation.theKneePointCalc.H = myModel.Conductor.OneCaseOfInstallation.InitialInstallation.H.Value;
                // The iteration limit comes from the knee-point entry itself, not from the initial
                // installation.
                mySagCalculation.theKneePointCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation.Iteration;
                mySagCalculation.theKneePointCalc.DoCalcKneePointH();

                // recordMaxValue is true, so a converged knee point can raise the model's MaxEs,
                // MaxH and MaxSag.
                this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation, mySagCalculation.theKneePointCalc, true);
            }
        }

        /// <summary>
        /// Produces one after-load table for the given strain state: a row per temperature, then
        /// five fixed rows for ice, gust, low temperature, high temperature and the installation
        /// criterion at the initial installation temperature. Nothing happens when
        /// afterLoadCalcInVar is null or its Iteration is zero or negative. The weather rows call
        /// the criteria fields, so performCalc must have built them first.
        /// </summary>
        public void performAfterLoadCalc(AfterLoadCalculationType afterLoadCalcInVar, CalcHaHbH.StrainLoadingValue vBfLoadCondition)
        {
            if (afterLoadCalcInVar != null && afterLoadCalcInVar.AfterLoadCalcInput.Iteration > 0)
            {
                // Rows are appended in calculation order and become AfterLoadCalcOutput at the
                // end.
                List<AllCalculationType> allCalcList=new List<AllCalculationType>();

                // MaxIteration is set once here and again inside each loop pass; the five weather
                // rows keep the value left by the loop.
                mySagCalculation.theSagAtGivenTCalc.MaxIteration = afterLoadCalcInVar.AfterLoadCalcInput.Iteration;
                // Decimal temperatures keep repeated additions exact, so a step of 0.1 lands
                // precisely on the end value.
                decimal startTemperature = afterLoadCalcInVar.AfterLoadCalcInput.StartTemperature;
                decimal endTemperature = afterLoadCalcInVar.AfterLoadCalcInput.EndTemperature;
                decimal tempStep = afterLoadCalcInVar.AfterLoadCalcInput.TemperatuteStep;

                decimal TempCounter = startTemperature;
                // Counts rows added; it always ends equal to the list's length and is written to
                // ItemsCnt.
                short itemCnt = 0;

                // Created up front but only filled by the last case, and the same object becomes
                // both the last array element and FinalCalc.
                AllCalculationType combinedControlCalc = new AllCalculationType();

                // A temperature list, when present, replaces the start/end/step range entirely.
                if (afterLoadCalcInVar.AfterLoadCalcInput.TempList != null)
                {
                    foreach (decimal t in afterLoadCalcInVar.AfterLoadCalcInput.TempList)
                    {
                        // Every pass resets the shared calculator because the previous
                        // DoCalcSagAtGivenT left its own results in these fields.
                        mySagCalculation.theSagAtGivenTCalc.MaxIteration = afterLoadCalcInVar.AfterLoadCalcInput.Iteration;
                        mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                        mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(vBfLoadCondition); // load cond before cond change
                        mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                        // Decimal to double conversion for the calculator's temperature input.
                        mySagCalculation.theSagAtGivenTCalc.TC = Convert.ToDouble(t);

                        mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();

                        // A new result object per row keeps list entries from sharing the same
                        // instance.
                        AllCalculationType got20CGV = new AllCalculationType();
                        this.copycalcToModel(got20CGV, mySagCalculation.theSagAtGivenTCalc, true);
                        allCalcList.Add(got20CGV);
                        itemCnt++;
                    }
                }
                else
                {
                    // Inclusive range: start −20, end 40, step 20 gives rows at −20, 0, 20 and 40;
                    // tempStep must be positive for the loop to end.
                    while (TempCounter <= endTemperature)
                    {
                        mySagCalculation.theSagAtGivenTCalc.MaxIteration = afterLoadCalcInVar.AfterLoadCalcInput.Iteration;
                        mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                        mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(vBfLoadCondition); // load cond before cond change
                        mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                        mySagCalculation.theSagAtGivenTCalc.TC = Convert.ToDouble(TempCounter);

                        mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();

                        AllCalculationType got20CGV = new AllCalculationType();
                        this.copycalcToModel(got20CGV, mySagCalculation.theSagAtGivenTCalc, true);
                        allCalcList.Add(got20CGV);
                        itemCnt++;
                        TempCounter += tempStep;
                    }
                }

                // wind + ice

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(vBfLoadCondition); // load cond before cond change
                // The ice criterion's weather case turns conductor diameter and bare weight into a
                // loaded weight for this row.
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.IceAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                // Temperature comes from the model's ice weather case, which holds the same value
                // copied into IceAutoSagCr.theWeatherCase.
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                AllCalculationType wdice = new AllCalculationType();
                this.copycalcToModel(wdice, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdice);
                itemCnt++;


                // gust

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(vBfLoadCondition); // load cond before cond change
                // Same pattern as the ice row, but with the gust criterion's load and temperature.
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.GustAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                 wdice = new AllCalculationType();
                this.copycalcToModel(wdice, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdice);
                itemCnt++;

                
                // low temperature

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(vBfLoadCondition); // load cond before cond change
                // The low-temperature criterion may also carry wind or ice, so its weight goes
                // through the same load calculation.
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.LowTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                AllCalculationType wdiceatlowtemp = new AllCalculationType();
                this.copycalcToModel(wdiceatlowtemp, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdiceatlowtemp);
                itemCnt++;

                
                // High temperature

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(vBfLoadCondition); // load cond before cond change
                // High-temperature row, built the same way from HighTempAutoSagCr.
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.HighTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                AllCalculationType wdiceathightemp = new AllCalculationType();
                this.copycalcToModel(wdiceathightemp, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdiceathightemp);
                itemCnt++;

                // Combined Controlling weather expecteds 
                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(vBfLoadCondition); // load cond before cond change
                // The last row uses the installation criterion's load but the initial
                // installation's temperature from the model, which copycalcToModel wrote when the
                // installation converged.
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.installAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.InitialInstallation.TC;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                
                this.copycalcToModel(combinedControlCalc, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(combinedControlCalc);
                itemCnt++;

                
                // The list is copied to an array; later changes to allCalcList would not reach the
                // model.
                afterLoadCalcInVar.AfterLoadCalcOutput = allCalcList.ToArray();
                afterLoadCalcInVar.ItemsCnt = itemCnt;
                // FinalCalc points at the same object as the last array element.
                afterLoadCalcInVar.FinalCalc = combinedControlCalc;
            }
        }

     
        /// <summary>
        /// Builds the stringing chart from an unloaded strain state: one row per temperature (two
        /// when a temperature list and a positive OrigWeight are given), then ice, gust, low, high
        /// and installation weather rows. Output goes to StringingChartOutout; nothing is produced
        /// when StringingChartCalc is null or its Iteration is zero or negative, although the
        /// shared calculator is still reset first.
        /// </summary>
        public void performStringChartCalc()
        {

            // All four before-load strains are zero, so the chart rows do not start from any
            // earlier loading.
            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();

            beforeLoadCondition.eam = 0.0;
            beforeLoadCondition.eap = 0.0;
            beforeLoadCondition.ebm = 0.0;
            beforeLoadCondition.ebp = 0.0;

            // These two steps run even when no stringing chart is requested.
            this.mySagCalculation.theSagAtGivenTCalc.er = this.mySagCalculation.theInitialInstallCalc.er;
            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change

            if (myModel.Conductor.OneCaseOfInstallation.StringingChartCalc != null && myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.Iteration > 0)
            {
                List<AllCalculationType> allCalcList = new List<AllCalculationType>();

                mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.Iteration;
                decimal startTemperature = myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.StartTemperature;
                decimal endTemperature = myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.EndTemperature;
                decimal tempStep = myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.TemperatuteStep;

                decimal TempCounter = startTemperature;

                // A temperature list replaces the start/end/step range, as in
                // performAfterLoadCalc.
                if (myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.TempList != null)
                {
                    foreach (decimal t in myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.TempList)
                    {


                        mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.Iteration;
                        mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                        mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                        mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                        mySagCalculation.theSagAtGivenTCalc.TC = Convert.ToDouble(t);

                        mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();

                        AllCalculationType wiregv = new AllCalculationType();
                        this.copycalcToModel(wiregv, mySagCalculation.theSagAtGivenTCalc, true);

                        allCalcList.Add(wiregv);

                        // The extra row at OrigWeight runs right after the bare-weight row at the
                        // same temperature, without a new InitBeforeLoadCondition call; only list
                        // mode produces these extra rows.
                        if(myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.OrigWeight>0.0)
                        {

                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.OrigWeight;
                            mySagCalculation.theSagAtGivenTCalc.TC = Convert.ToDouble(t);

                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();

                            AllCalculationType wiregv2 = new AllCalculationType();
                            this.copycalcToModel(wiregv2, mySagCalculation.theSagAtGivenTCalc, true);

                            allCalcList.Add(wiregv2);

                        }

                    }
                }
                else
                {
                    // Inclusive range, same rules as in performAfterLoadCalc; no OrigWeight rows
                    // are added here.
                    while (TempCounter <= endTemperature)
                    {

                        mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartInput.Iteration;
                        mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                        mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                        mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                        mySagCalculation.theSagAtGivenTCalc.TC = Convert.ToDouble(TempCounter);

                        mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();

                        AllCalculationType wiregv = new AllCalculationType();
                        this.copycalcToModel(wiregv, mySagCalculation.theSagAtGivenTCalc, true);

                        allCalcList.Add(wiregv);


                        TempCounter += tempStep;
                    }
                }

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                // Ice weather row, built from IceAutoSagCr's load and the model's ice wire
                // temperature.
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.IceAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                AllCalculationType wdice = new AllCalculationType();
                this.copycalcToModel(wdice, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdice);

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.GustAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                AllCalculationType wdice2 = new AllCalculationType();
                this.copycalcToModel(wdice2, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdice2);

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.LowTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                AllCalculationType wdice3 = new AllCalculationType();
                this.copycalcToModel(wdice3, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdice3);

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.HighTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                AllCalculationType wdice4 = new AllCalculationType();
                this.copycalcToModel(wdice4, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdice4);

                mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                // Unlike performAfterLoadCalc, the installation row here uses the installation
                // weather case's own wire temperature rather than the initial installation's TC.
                mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = this.installAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireTempT;

                mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                AllCalculationType wdice5 = new AllCalculationType();
                this.copycalcToModel(wdice5, mySagCalculation.theSagAtGivenTCalc, true);

                allCalcList.Add(wdice5);


                // Rows appear in this order: temperature rows, then ice, gust, low temperature,
                // high temperature and installation.
                myModel.Conductor.OneCaseOfInstallation.StringingChartCalc.StringingChartOutout = allCalcList.ToArray();
            }
        }

        /// <summary>
        /// Runs the wind/ice sag case for the given weather case, starting from the initial
        /// installation's after-load strains, and copies the loads and sag results onto
        /// WindIceAndColdTSag. If it converges and a knee point is requested, it also runs a knee
        /// point from the wind/ice after-load strains. It does nothing when WindIceAndColdTSag is
        /// null or its Iteration is zero or negative.
        /// </summary>
        public void performWindIceCalc(CalcHaHbH.WeatherCase WindIceWethcaseIn)
        {
            if (myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag != null && myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.Iteration > 0)
            {
                mySagCalculation.theWindandIceLoadSagCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.Iteration;
                mySagCalculation.theWindandIceLoadSagCalc.er = mySagCalculation.theInitialInstallCalc.er;
                // The weather case is passed in directly; performCalc passes IceTC, the ice
                // criterion's weather.
                mySagCalculation.theWindandIceLoadSagCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading, WindIceWethcaseIn); // load cond before cond change
                mySagCalculation.theWindandIceLoadSagCalc.DoCalcWindIceSag();

                // Wind, combined and ice load components come from the calculator so the model
                // shows how the effective weight was built.
                myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.Wwi = mySagCalculation.theWindandIceLoadSagCalc.Wwi;
                myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.Ww = mySagCalculation.theWindandIceLoadSagCalc.Ww;
                myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.wi = mySagCalculation.theWindandIceLoadSagCalc.wi;
                myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.effectiveWeight.Value = mySagCalculation.theWindandIceLoadSagCalc.effectiveWeightForCalc;

                myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.Vwmph = mySagCalculation.theWindandIceLoadSagCalc.Vwmph;
                myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.iceTin = mySagCalculation.theWindandIceLoadSagCalc.iceTin;
                // Ice density is taken from the passed weather case rather than from the
                // calculator.
                myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.dIcedensity = WindIceWethcaseIn.WireIceDensity;

                copycalcToModel(myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag, mySagCalculation.theWindandIceLoadSagCalc, true);

                // Same 0.001 threshold that copycalcToModel uses to decide whether results are
                // valid.
                if (Math.Abs(mySagCalculation.theWindandIceLoadSagCalc.TargetConvergence) < 0.001)
                {
                    if (myModel.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation != null && myModel.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation.Iteration > 0)
                    {
                        // knee poin aft condition should run only after sag at given temperature converged

                        // it should be run after the after load calc
                        mySagCalculation.theKneePointCalc.InitBeforeLoadCondition(mySagCalculation.theWindandIceLoadSagCalc.valAftLoading);
                        //   Having converged for initial case for wi force reduction it should relate to the initial install temperature case since we are talkng of decrease in tension
                        mySagCalculation.theKneePointCalc.H = myModel.Conductor.OneCaseOfInstallation.InitialInstallation.H.Value;
                        // The knee point starts from the initial installation's H (as stored on
                        // the model) but from the wind/ice after-load strains, so it measures the
                        // change caused by that load.
                        mySagCalculation.theKneePointCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.KneePointAfterInitialInstallation.Iteration;
                        mySagCalculation.theKneePointCalc.DoCalcKneePointH();

                        // A fresh result object replaces any earlier knee-point result on each
                        // run.
                        myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.KneeePointAfterWindIceLoad = new AllCalculationType();
                        // The weight recorded here is the initial installation's effective weight,
                        // not the wind/ice weight.
                        myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.KneeePointAfterWindIceLoad.effectiveWeight.Value = mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc;
                        
                        this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.KneeePointAfterWindIceLoad, mySagCalculation.theKneePointCalc, true);
                    }

                }
            }

        }


        /// <summary>
        /// Copies the model's weather fields into the calculator's weather case one by one;
        /// NescConstant maps to KnescConstant. It also writes the wind pressure back onto the model
        /// as AirDensityFactor times velocity squared. For example, a factor of 0.0025 and a
        /// velocity of 40 give 4.0. The calculator's weather case does not receive that pressure
        /// from here.
        /// </summary>
        protected void copyModelWeatherToCalc(SingleWeatherCaseType frmModel, CalcHaHbH.WeatherCase toCalc)
        {
            toCalc.AirDensityFactor = frmModel.AirDensityFactor;
            toCalc.AmbientTempT = frmModel.AmbientTempT;
            toCalc.Description = frmModel.Description;
            toCalc.KnescConstant = frmModel.NescConstant;
            toCalc.WeatherLoadFactor = frmModel.WeatherLoadFactor;
            toCalc.WindVelocity = frmModel.WindVelocity;
            toCalc.WireGustResponseFactor = frmModel.WireGustResponseFactor;
            toCalc.WireIceDensity = frmModel.WireIceDensity;
            toCalc.WireIceLoad = frmModel.WireIceLoad;
            toCalc.WireIceThickness = frmModel.WireIceThickness;
            toCalc.WireTempT = frmModel.WireTempT;
            toCalc.WireWindHeightAdjustModel = frmModel.WireWindHeightAdjustModel;
            frmModel.WindPresure = frmModel.AirDensityFactor * Math.Pow(frmModel.WindVelocity, 2);
        }


        /// <summary>
        /// Copies one calculator's results into a model result object. Units are marked as feet and
        /// pounds. When |TargetConvergence| exceeds 0.001 only H and sag are zeroed and every other
        /// field keeps its previous value. With recordMaxValue true, converged results also raise
        /// the model's MaxEs, MaxH and MaxSag. Inclined-span results are added only for a positive
        /// inclination.
        /// </summary>
        protected void copycalcToModel(AllCalculationType modelSide, CalcHaHbH.AllCalculation calcSide, bool recordMaxValue)
        {
            // there are no model units to convert to calc units, every thing in model has no units
            // no unit conversion to calc,  internal units for calc lib have been set as inch lb deg-c
            // converstion needed from calc units to model units

            modelSide.SagFt.units = SagTypeUnits.ft;
            modelSide.H.units = TensionTypeUnits.lbs;
            modelSide.TlTsn.units = TensionTypeUnits.lbs;
            // A non-converged result is shown as zero sag and zero H, which is the signal callers
            // and readers of the model see.
            if (Math.Abs(calcSide.TargetConvergence) > 0.001)
            {
                modelSide.H.Value = 0.0;
                modelSide.SagFt.Value = 0.0;
            }
            else
            {
                // Converged results overwrite every copied field, including the effective weight
                // set by some callers just before this call.
                modelSide.effectiveWeight.Value = calcSide.effectiveWeightForCalc;
                modelSide.SagFt.Value = calcSide.Sag;
                modelSide.TC = calcSide.TC;
                modelSide.H.Value = calcSide.H;
                modelSide.TlTsn.Value = calcSide.TotalTension;
                // A fraction of rated strength: 6000 lb over a 30000 lb rating gives 0.2, which is
                // what the auto-sag check compares against PcntRTS.
                modelSide.currentPcentRTS = modelSide.TlTsn.Value / this.mySagCalculation.theConductor.RTSUltimateTension;
                modelSide.es = calcSide.eS;

                // The maxima are kept on the model and only ever grow during a run, because each
                // is replaced only by a larger value.
                if (recordMaxValue)
                {
                    // exclude unplausible value or broken wire - like tension values
                    if (Math.Abs(calcSide.eS) < 100 && calcSide.eS > myModel.Conductor.OneCaseOfInstallation.MaxEs)
                        myModel.Conductor.OneCaseOfInstallation.MaxEs = calcSide.eS;
                    // H counts only when its magnitude is below the rated strength; for example,
                    // with a 30000 lb rating an H of 31000 is ignored.
                    if (Math.Abs(calcSide.H) < myModel.Conductor.ConductorProperty.RTSUltimateTension && calcSide.H > myModel.Conductor.OneCaseOfInstallation.MaxH)
                        myModel.Conductor.OneCaseOfInstallation.MaxH = calcSide.H;
                    // Sag counts only below 1,000,000 in magnitude and only for temperatures up to
                    // MaxOperTempr, so a case above the maximum operating temperature never sets
                    // MaxSag.
                    if (Math.Abs(calcSide.Sag) < 1000000 && calcSide.Sag > myModel.Conductor.OneCaseOfInstallation.MaxSag && calcSide.TC <= myModel.Conductor.ConductorProperty.MaxOperTempr)
                        myModel.Conductor.OneCaseOfInstallation.MaxSag = calcSide.Sag;
                }

                // Strain and component tensions are copied without any unit change.
                modelSide.eR = calcSide.er;
                modelSide.TargetCovengence = calcSide.TargetConvergence;
                modelSide.ea = calcSide.ea;
                modelSide.eaT = calcSide.eaT;
                modelSide.eb = calcSide.eb;
                modelSide.ebT = calcSide.ebT;
                modelSide.Ha5 = calcSide.Ha5;
                modelSide.Hae = calcSide.Hae;
                modelSide.Hap = calcSide.Hap;
                modelSide.Halb = calcSide.Halb;
                modelSide.Hb5 = calcSide.Hb5;
                modelSide.Hbe = calcSide.Hbe;
                modelSide.Hbp = calcSide.Hbp;
                modelSide.Hblb = calcSide.Hblb;

                // The loading-value objects are created on first use and reused afterwards, so
                // their fields are overwritten, not replaced.
                if (modelSide.ValueBeforeLoading == null)
                    modelSide.ValueBeforeLoading = new LoadingValue();
                modelSide.ValueBeforeLoading.eam = calcSide.valBfLoading.eam;
                modelSide.ValueBeforeLoading.eap = calcSide.valBfLoading.eap;
                modelSide.ValueBeforeLoading.ebm = calcSide.valBfLoading.ebm;
                modelSide.ValueBeforeLoading.ebp = calcSide.valBfLoading.ebp;

                if (modelSide.ValueAfterLoading == null)
                    modelSide.ValueAfterLoading = new LoadingValue();

                modelSide.ValueAfterLoading.eam = calcSide.valAftLoading.eam;
                modelSide.ValueAfterLoading.eap = calcSide.valAftLoading.eap;
                modelSide.ValueAfterLoading.ebm = calcSide.valAftLoading.ebm;
                modelSide.ValueAfterLoading.ebp = calcSide.valAftLoading.ebp;

                // Only a positive inclination creates InclinedSpanResults; zero or negative
                // inclination leaves whatever was there before.
                if (calcSide.condVal.Sinclination > 0)
                {
                    modelSide.InclinedSpanResults = new InclinedResultType();

                    modelSide.InclinedSpanResults.XR = calcSide.XR;
                    modelSide.InclinedSpanResults.XL = calcSide.XL;
                    modelSide.InclinedSpanResults.XM = calcSide.XM;
                    modelSide.InclinedSpanResults.XD = calcSide.XD;

                    modelSide.InclinedSpanResults.DR = calcSide.DR;
                    modelSide.InclinedSpanResults.DL = calcSide.DL;
                    
                    modelSide.InclinedSpanResults.hD = calcSide.hD;
                    modelSide.InclinedSpanResults.TR = calcSide.TR;
                    modelSide.InclinedSpanResults.TL = calcSide.TL;

                }
            }
        }

        /// <summary>
        /// Finds the temperature at which the conductor reaches the sag set on
        /// TemperatureAtMaxSagCalculation. It starts from the initial installation's er,
        /// temperature and after-load strains at bare weight. recordMaxValue is false, so this case
        /// never changes the model's maxima. It does nothing when the entry is null or its
        /// Iteration is zero or negative.
        /// </summary>
        public void performTempAtMaxSagCalc()
        {
            if (myModel.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation != null && myModel.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation.Iteration > 0)
            {
                mySagCalculation.theTempAtMaxSagCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theTempAtMaxSagCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight;
                mySagCalculation.theTempAtMaxSagCalc.TC = myModel.Conductor.OneCaseOfInstallation.InitialInstallation.TC;
                // The target sag is read from the same model entry that later receives the
                // results.
                mySagCalculation.theTempAtMaxSagCalc.Sag = myModel.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation.SagFt.Value;
                mySagCalculation.theTempAtMaxSagCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation.Iteration;
                // Strains are taken after the initial installation's loading, so the search starts
                // from the settled wire.
                mySagCalculation.theTempAtMaxSagCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                mySagCalculation.theTempAtMaxSagCalc.DoCalcTemperatureMaxSag();
                myModel.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation.effectiveWeight.Value = mySagCalculation.theTempAtMaxSagCalc.effectiveWeightForCalc;
                copycalcToModel(myModel.Conductor.OneCaseOfInstallation.TemperatureAtMaxSagCalculation, mySagCalculation.theTempAtMaxSagCalc, false);

            }
        }

        /// <summary>
        /// Runs creep only when YearCreepCalc is present with a positive Iteration. It always runs
        /// a 10-year creep at the reference temperature and then a 10-year table. When DoYearsCreep
        /// is set it also runs 30, 25, 20, 15 and 5-year tables. Every table uses the temperature
        /// range from ThirtyYrCreep's input and the extreme-weather strain state chosen here.
        /// </summary>
        public void performCreep()
        {
            if (myModel.Conductor.OneCaseOfInstallation.YearCreepCalc != null && myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Iteration > 0)
            {
                // TR_RefT on the model is set from the conductor row in performCalc, so this must
                // run after that copy.
                mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.TR_RefT;
                // The single creep run uses ten years; the table loops below set their own year
                // each pass.
                mySagCalculation.theYearCreepCalc.year = 10;    // in 10 yrs as rev16
                mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight;
                mySagCalculation.theYearCreepCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Iteration;
                mySagCalculation.theYearCreepCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                mySagCalculation.theYearCreepCalc.er = mySagCalculation.theInitialInstallCalc.er;
                mySagCalculation.theYearCreepCalc.do10YearCreep();
                // Only the positive strain components are stored from the single 10-year creep
                // run.
                myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.AfterTenYearCreep = new LoadingValue();
                myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.AfterTenYearCreep.eap = mySagCalculation.theYearCreepCalc.valAft10yrCreepLoading.eap;
                myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.AfterTenYearCreep.ebp = mySagCalculation.theYearCreepCalc.valAft10yrCreepLoading.ebp;

                // The extreme-weather strain state comes from the wind/ice case when it produced
                // after-load values, otherwise from the initial installation.
                CalcHaHbH.StrainLoadingValue wdicevalueAftLoad = new CalcHaHbH.StrainLoadingValue();
                if (myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag != null && myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.ValueAfterLoading != null)
                {
                    wdicevalueAftLoad.eam = myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.ValueAfterLoading.eam;
                    wdicevalueAftLoad.eap = myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.ValueAfterLoading.eap;
                    wdicevalueAftLoad.ebm = myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.ValueAfterLoading.ebm;
                    wdicevalueAftLoad.ebp = myModel.Conductor.OneCaseOfInstallation.WindIceAndColdTSag.ValueAfterLoading.ebp;
                }
                else
                {
                    // no wind-ice after-load state available - use the installed post-load strain
                    wdicevalueAftLoad.eam = mySagCalculation.theInitialInstallCalc.valAftLoading.eam;
                    wdicevalueAftLoad.eap = mySagCalculation.theInitialInstallCalc.valAftLoading.eap;
                    wdicevalueAftLoad.ebm = mySagCalculation.theInitialInstallCalc.valAftLoading.ebm;
                    wdicevalueAftLoad.ebp = mySagCalculation.theInitialInstallCalc.valAftLoading.ebp;
                }

                // One temperature range, from the 30-year input, serves every year's table.
                decimal temprature1 = myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.StartTemperature;
                decimal temprature2 = myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.EndTemperature;
                decimal temprature3 = myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcInput.TemperatuteStep;

                // The extra year tables are built in descending order of years; each gets its own
                // fresh pair of lists.
                if (myModel.DoYearsCreep)
                {

                    List<CreepYearTypeCreepYearCalcOutput> CreepYearTypeList = new List<CreepYearTypeCreepYearCalcOutput>();
                    List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad> CreepYearTypeExtrmWeatherVarList = new List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad>();

                    // Each call fills both lists: plain creep rows and rows after extreme weather.
                    PoneCreepYearOut(30, temprature1, temprature2, temprature3, CreepYearTypeList, CreepYearTypeExtrmWeatherVarList, wdicevalueAftLoad);
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcOutput = CreepYearTypeList.ToArray();
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.ThirtyYrCreep.CreepYearCalcOutputAfterExtrmLoad = CreepYearTypeExtrmWeatherVarList.ToArray();


                    List<CreepYearTypeCreepYearCalcOutput> CreepYearTypeList1 = new List<CreepYearTypeCreepYearCalcOutput>();
                    List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad> CreepYearTypeExtrmWeatherVarList1 = new List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad>();

                    PoneCreepYearOut(25, temprature1, temprature2, temprature3, CreepYearTypeList1, CreepYearTypeExtrmWeatherVarList1, wdicevalueAftLoad);
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcOutput = CreepYearTypeList1.ToArray();
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyFiveYrCreep.CreepYearCalcOutputAfterExtrmLoad = CreepYearTypeExtrmWeatherVarList1.ToArray();


                    List<CreepYearTypeCreepYearCalcOutput> CreepYearTypeList2 = new List<CreepYearTypeCreepYearCalcOutput>();
                    List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad> CreepYearTypeExtrmWeatherVarList2 = new List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad>();

                    PoneCreepYearOut(20, temprature1, temprature2, temprature3, CreepYearTypeList2, CreepYearTypeExtrmWeatherVarList2, wdicevalueAftLoad);
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcOutput = CreepYearTypeList2.ToArray();
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.TwentyYrCreep.CreepYearCalcOutputAfterExtrmLoad = CreepYearTypeExtrmWeatherVarList2.ToArray();

                    List<CreepYearTypeCreepYearCalcOutput> CreepYearTypeList3 = new List<CreepYearTypeCreepYearCalcOutput>();
                    List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad> CreepYearTypeExtrmWeatherVarList3 = new List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad>();

                    PoneCreepYearOut(15, temprature1, temprature2, temprature3, CreepYearTypeList3, CreepYearTypeExtrmWeatherVarList3, wdicevalueAftLoad);
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcOutput = CreepYearTypeList3.ToArray();
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.FiftenYrCreep.CreepYearCalcOutputAfterExtrmLoad = CreepYearTypeExtrmWeatherVarList3.ToArray();


                    List<CreepYearTypeCreepYearCalcOutput> CreepYearTypeList4 = new List<CreepYearTypeCreepYearCalcOutput>();
                    List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad> CreepYearTypeExtrmWeatherVarList4 = new List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad>();

                    PoneCreepYearOut(5, temprature1, temprature2, temprature3, CreepYearTypeList4, CreepYearTypeExtrmWeatherVarList4, wdicevalueAftLoad);
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcOutput = CreepYearTypeList4.ToArray();
                    myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.FiveYrCreep.CreepYearCalcOutputAfterExtrmLoad = CreepYearTypeExtrmWeatherVarList4.ToArray();

                }

                // Start of the 10-year table's temperature range.
                decimal hotrev16 = temprature2;

                // Without year tables the start is set ten degrees above the end, so the
                // temperature loop is skipped and only the five weather rows remain. For example,
                // with start 0 and end 100, DoYearsCreep gives one temperature row at 100;
                // otherwise the start is 110 and no temperature rows are added.
                if (!myModel.DoYearsCreep)
                {
                    hotrev16 = temprature2 + 10;
                }

                List<CreepYearTypeCreepYearCalcOutput> CreepYearTypeList10 = new List<CreepYearTypeCreepYearCalcOutput>();
                List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad> CreepYearTypeExtrmWeatherVarList10 = new List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad>();

                // The 10-year table is always written, whatever DoYearsCreep says.
                PoneCreepYearOut(10, hotrev16, temprature2, temprature3, CreepYearTypeList10, CreepYearTypeExtrmWeatherVarList10, wdicevalueAftLoad);
                myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcOutput = CreepYearTypeList10.ToArray();
                myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep.CreepYearCalcOutputAfterExtrmLoad = CreepYearTypeExtrmWeatherVarList10.ToArray();

            }
        }

        /// <summary>
        /// Fills two lists for one creep year. The first pass runs doNYearCreep for each
        /// temperature in the inclusive range and then five weather rows: ice, gust, low
        /// temperature, high temperature and installation. The second pass repeats both with
        /// doNYearCreepAfterExtrmWeather and the given extreme-weather strains. Every row is copied
        /// with recordMaxValue true, so creep results can raise the model's maxima.
        /// </summary>
        private void PoneCreepYearOut(int creepyr, decimal startingTempr, decimal endingTempr, decimal temprSteps, List<CreepYearTypeCreepYearCalcOutput> arrayYearCreepOut, List<CreepYearTypeCreepYearCalcOutputAfterExtrmLoad> arrayYearCreepOutExtrmWeather, CalcHaHbH.StrainLoadingValue extrmWeatherAfterLoadVar)
        {
            decimal TempCounter = startingTempr;

            // Inclusive range; a start above the end produces no temperature rows, and temprSteps
            // must be positive for the loop to end.
            while (TempCounter <= endingTempr)
            { // this arrya has to be fresh for each creep year
                CreepYearTypeCreepYearCalcOutput creepcalcLoopvar = new CreepYearTypeCreepYearCalcOutput();
                mySagCalculation.theYearCreepCalc.year = creepyr;
                mySagCalculation.theYearCreepCalc.TC = Convert.ToDouble(TempCounter);
                // Assigns the weight to itself, so the temperature rows use whatever weight
                // theYearCreepCalc already holds from its last use.
                mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = mySagCalculation.theYearCreepCalc.effectiveWeightForCalc;
                // CreepA and Creepb come from the model's creep entry for every row.
                mySagCalculation.theYearCreepCalc.doNYearCreep(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb);
                copycalcToModel(creepcalcLoopvar, mySagCalculation.theYearCreepCalc, true);
                arrayYearCreepOut.Add(creepcalcLoopvar);
                TempCounter += temprSteps;
            }

            CreepYearTypeCreepYearCalcOutput creepcalcLoopvar2 = new CreepYearTypeCreepYearCalcOutput();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            // From here on each weather row sets its own temperature and loaded weight before
            // running creep.
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = IceAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreep(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb);
            copycalcToModel(creepcalcLoopvar2, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOut.Add(creepcalcLoopvar2);

            CreepYearTypeCreepYearCalcOutput creepcalcLoopvar3 = new CreepYearTypeCreepYearCalcOutput();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = GustAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreep(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb);
            copycalcToModel(creepcalcLoopvar3, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOut.Add(creepcalcLoopvar3);

            CreepYearTypeCreepYearCalcOutput creepcalcLoopvar4 = new CreepYearTypeCreepYearCalcOutput();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = this.LowTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreep(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb);
            copycalcToModel(creepcalcLoopvar4, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOut.Add(creepcalcLoopvar4);

            CreepYearTypeCreepYearCalcOutput creepcalcLoopvar5 = new CreepYearTypeCreepYearCalcOutput();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = this.HighTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreep(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb);
            copycalcToModel(creepcalcLoopvar5, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOut.Add(creepcalcLoopvar5);

            CreepYearTypeCreepYearCalcOutput creepcalcLoopvar6 = new CreepYearTypeCreepYearCalcOutput();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = this.installAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreep(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb);
            copycalcToModel(creepcalcLoopvar6, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOut.Add(creepcalcLoopvar6);

            // outside the loop - the extreme weather after creep calc
            // the model doesnt say anything about whether to do the creep calc of 30, 25, 15 and 5 years after creep -- so we go with it

            TempCounter = startingTempr;
            // After line-up of the weather rows, effectiveWeightForCalc holds the installation
            // weather weight, and this second temperature loop does not change it.
            while (TempCounter <= endingTempr)
            {
                CreepYearTypeCreepYearCalcOutputAfterExtrmLoad creepcalcLoopvar = new CreepYearTypeCreepYearCalcOutputAfterExtrmLoad();
                mySagCalculation.theYearCreepCalc.year = creepyr;
                mySagCalculation.theYearCreepCalc.TC = Convert.ToDouble(TempCounter);
                // The weight is recorded before the calculation runs, so the row shows the weight
                // that was passed in.
                creepcalcLoopvar.effectiveWeight.Value = mySagCalculation.theYearCreepCalc.effectiveWeightForCalc;
                // Uses the extreme-weather after-load strains as the starting state for this creep
                // calculation.
                mySagCalculation.theYearCreepCalc.doNYearCreepAfterExtrmWeather(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb, extrmWeatherAfterLoadVar);
                copycalcToModel(creepcalcLoopvar, mySagCalculation.theYearCreepCalc, true);
                arrayYearCreepOutExtrmWeather.Add(creepcalcLoopvar);
                TempCounter += temprSteps;
            }

            CreepYearTypeCreepYearCalcOutputAfterExtrmLoad creepcalcLoopvar7 = new CreepYearTypeCreepYearCalcOutputAfterExtrmLoad();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.WireTempT;
            // Extreme-weather ice row; the four that follow use gust, low temperature, high
            // temperature and installation in the same order as the first pass.
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = IceAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreepAfterExtrmWeather(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb, extrmWeatherAfterLoadVar);
            copycalcToModel(creepcalcLoopvar7, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOutExtrmWeather.Add(creepcalcLoopvar7);

            CreepYearTypeCreepYearCalcOutputAfterExtrmLoad creepcalcLoopvar8 = new CreepYearTypeCreepYearCalcOutputAfterExtrmLoad();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = GustAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreepAfterExtrmWeather(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb, extrmWeatherAfterLoadVar);
            copycalcToModel(creepcalcLoopvar8, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOutExtrmWeather.Add(creepcalcLoopvar8);

            CreepYearTypeCreepYearCalcOutputAfterExtrmLoad creepcalcLoopvar9 = new CreepYearTypeCreepYearCalcOutputAfterExtrmLoad();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = this.LowTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreepAfterExtrmWeather(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb, extrmWeatherAfterLoadVar);
            copycalcToModel(creepcalcLoopvar9, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOutExtrmWeather.Add(creepcalcLoopvar9);

            CreepYearTypeCreepYearCalcOutputAfterExtrmLoad creepcalcLoopvar10 = new CreepYearTypeCreepYearCalcOutputAfterExtrmLoad();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = this.HighTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreepAfterExtrmWeather(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb, extrmWeatherAfterLoadVar);
            copycalcToModel(creepcalcLoopvar10, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOutExtrmWeather.Add(creepcalcLoopvar10);

            CreepYearTypeCreepYearCalcOutputAfterExtrmLoad creepcalcLoopvar11 = new CreepYearTypeCreepYearCalcOutputAfterExtrmLoad();
            mySagCalculation.theYearCreepCalc.year = creepyr;
            mySagCalculation.theYearCreepCalc.TC = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase.WireTempT;
            mySagCalculation.theYearCreepCalc.effectiveWeightForCalc = this.installAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
            mySagCalculation.theYearCreepCalc.doNYearCreepAfterExtrmWeather(creepyr, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.CreepA, myModel.Conductor.OneCaseOfInstallation.YearCreepCalc.Creepb, extrmWeatherAfterLoadVar);
            copycalcToModel(creepcalcLoopvar11, mySagCalculation.theYearCreepCalc, true);
            arrayYearCreepOutExtrmWeather.Add(creepcalcLoopvar11);

        }


        // ---------- sqlce db
        private void ConnecttoDB_save_table() // preparation for saving the conducotr table into an xmlfile into the program folder duing installation
        {

            // Reads every conductor row, saves the table with its schema to an XML file in the
            // current working directory, and caches the first row.
            string setValueString = "select * from ConductorProperty";

            SqlCeCommand SCmdObj = new SqlCeCommand(setValueString, this.coductorDB);
            SqlCeDataAdapter SAdptrObj = new SqlCeDataAdapter(SCmdObj);
            SqlCeCommandBuilder SCmdBuilderObj = new SqlCeCommandBuilder(SAdptrObj);

            DataTable dt = new DataTable();

            SAdptrObj.Fill(dt);

            if (dt.Rows.Count != 1)
            {

            }

            // The table name becomes the element name used in the XML file.
            dt.TableName = "Conductors";
            // XmlWriteMode.WriteSchema stores the column types so a later ReadXml can rebuild the
            // table without a separate schema.
            dt.WriteXml("rulongdata2.xml", XmlWriteMode.WriteSchema);

            this.condtrDataRow = dt.Rows[0];
        }

        /// <summary>
        /// Looks up one conductor by exact name through a parameterized SQL query and caches the
        /// first returned row.
        /// </summary>
        private void ConnecttoDB_original()
        {

            // user related queries

            string setValueString = "select * from ConductorProperty where [ConcantenatedConductorName]=@testnam";

            SqlCeCommand SCmdObj = new SqlCeCommand(setValueString, this.coductorDB);
            SCmdObj.Parameters.Add("@testnam", SqlDbType.NVarChar);
            SqlCeDataAdapter SAdptrObj = new SqlCeDataAdapter(SCmdObj);
            SqlCeCommandBuilder SCmdBuilderObj = new SqlCeCommandBuilder(SAdptrObj);



            DataTable dt = new DataTable();

            // The model's conductor name is trimmed before matching, so surrounding spaces do not
            // affect the lookup.
            SCmdObj.Parameters["@testnam"].Value = this.myModel.Conductor.Name.Trim();

            SAdptrObj.Fill(dt);

            if (dt.Rows.Count != 1)
            {

            }

            this.condtrDataRow = dt.Rows[0];
        }



        // preferred access 1 = sqlce  1000+ conductors
        private void ConnecttoDB()
        {

            // Searches the in-memory ConductorTable; doubling single quotes keeps the filter
            // string valid, so a name A'B becomes 'A''B'. Only the first match is used, and an
            // empty result makes results[0] throw IndexOutOfRangeException.
            DataRow[] results = this.ConductorTable.Select("[ConcantenatedConductorName]='" + this.myModel.Conductor.Name.Trim().Replace("'", "''") + "'");
            this.condtrDataRow = results[0];


        }

      
        // perferred access 2  = xml file from sqlce  1000+ conductors -- yet to be fixed
        private void ConnecttoDB_original2()
        {
            // Same filter as ConnecttoDB, but against a table read from the XML file named by the
            // model.
            DataTable dt = new DataTable();

            // ReadXml needs the schema in the file to create the columns, as written by
            // WriteSchema.
            dt.ReadXml(myModel.databasefilename);

            DataRow[] results = dt.Select("[ConcantenatedConductorName]='" + this.myModel.Conductor.Name.Trim().Replace("'", "''") + "'");
            this.condtrDataRow = results[0];


        }


        /// <summary>
        /// Runs the whole calculation on the given model and returns that same model, filled in. It
        /// opens a log and loads the conductor into both the engine and the model. It then settles
        /// the initial installation, directly or by auto-sagging, and runs the later cases in the
        /// order their data needs. Finally it closes the log. ConductorTable must hold the model's
        /// conductor by name.
        /// </summary>
        public ACCCSagCalc performCalc(ACCCSagCalc modelin)
        {
            // Every helper reads from this field, so it must be set before anything else.
            myModel = modelin;
            LogFileOutFullPath = modelin.OutputDirectory;

            // The output directory is created if missing; the log file goes inside it.
            if (!Directory.Exists(LogFileOutFullPath))
                Directory.CreateDirectory(LogFileOutFullPath);

            // The file name holds month, day, year, 12-hour hour, minutes and seconds; with hh and
            // no AM/PM marker, runs twelve hours apart at the same clock time get the same name,
            // and append mode adds to that file.
            LogFileOutFullPath = LogFileOutFullPath + Path.DirectorySeparatorChar.ToString() + DateTime.Now.ToString("MM.dd.yyyy.hh.mm.ss") + ".log";

            LoggerWriter = new StreamWriter(LogFileOutFullPath, true);

            // The engine is rebuilt every run, so no calculator state survives between runs; only
            // condtrDataRow is kept.
            mySagCalculation = new CalcHaHbH(LoggerWriter);
            
            {
                // The cached row is reused when the names match ignoring case; a different
                // conductor name triggers a new lookup.
                if (condtrDataRow==null || string.Compare(Convert.ToString(condtrDataRow["ConcantenatedConductorName"]), myModel.Conductor.Name, StringComparison.CurrentCultureIgnoreCase) != 0)
                {
                    // not present or there is a change condfromconductor Pivot has happened change of reference conductor 

                    ConnecttoDB();
                }


                // The model's name, not the row's, is stored on both sides.
                mySagCalculation.theConductor.Name = myModel.Conductor.Name;
                // ConductorProperty is created on demand so the copies below have somewhere to go.
                if (myModel.Conductor.ConductorProperty == null)
                {
                    myModel.Conductor.ConductorProperty = new ConductorProperty();
                }
                // For IsTW conductors area, strength and weight are doubled and diameter is
                // multiplied by 1.640 before any case runs.
                mySagCalculation.theConductor.AConductorArea = Convert.ToDouble(condtrDataRow["TotalArea_in2"]);
                if (myModel.Conductor.ConductorProperty.IsTW)
                {
                    mySagCalculation.theConductor.AConductorArea = mySagCalculation.theConductor.AConductorArea * 2;
                }
                // Each property is written to the engine first and then copied to the model, so
                // the model shows the scaled value the engine uses.
                myModel.Conductor.ConductorProperty.AConductorArea = mySagCalculation.theConductor.AConductorArea;
                mySagCalculation.theConductor.OutsideDiameter = Convert.ToDouble(condtrDataRow["NominalOd_in"]);
                if (myModel.Conductor.ConductorProperty.IsTW)
                {
                    mySagCalculation.theConductor.OutsideDiameter = mySagCalculation.theConductor.OutsideDiameter * 1.640;
                }
                myModel.Conductor.ConductorProperty.OutsieDiameter = mySagCalculation.theConductor.OutsideDiameter;
                myModel.Conductor.ConductorProperty.Name = mySagCalculation.theConductor.Name;
                // Rated strength is needed before convertTtlTesnToHrzn and copycalcToModel run,
                // since both divide or multiply by it.
                mySagCalculation.theConductor.RTSUltimateTension = Convert.ToDouble(condtrDataRow["TotalRTS_lbf"]);
                if (myModel.Conductor.ConductorProperty.IsTW)
                {
                    mySagCalculation.theConductor.RTSUltimateTension = mySagCalculation.theConductor.RTSUltimateTension * 2;
                }
                myModel.Conductor.ConductorProperty.RTSUltimateTension = mySagCalculation.theConductor.RTSUltimateTension;
                // The stored maximum operating temperature is lowered by one degree: 180 becomes
                // 179.
                myModel.Conductor.ConductorProperty.MaxOperTempr = Convert.ToDouble(condtrDataRow["MaxOpTemp_C"]) - 1.0; //mvp -1 
                // A stored value of 1 or less leads to 60 being used instead, e.g. a stored 0
                // becomes −1 and then 60.
                if (myModel.Conductor.ConductorProperty.MaxOperTempr <= 0) myModel.Conductor.ConductorProperty.MaxOperTempr = 60; // 100s of the db got no value

                // Span and inclination are copied from the install condition, the same source
                // convertTtlTesnToHrzn reads.
                mySagCalculation.theConductor.Sspan = myModel.InstallCondition.Sspan;
                mySagCalculation.theConductor.Sinclination = myModel.InstallCondition.Sincline;
                // The reference temperature is copied to both ConductorProperty and the conductor
                // itself; performCreep reads the latter.
                mySagCalculation.theConductor.TR_RefT = Convert.ToDouble(condtrDataRow["WireFileRefTemp_C"]);
                myModel.Conductor.ConductorProperty.TR_RefT = mySagCalculation.theConductor.TR_RefT;
                myModel.Conductor.TR_RefT = mySagCalculation.theConductor.TR_RefT;
                // The stored weight is divided by 1000, so 1066 becomes 1.066, and then doubled
                // for IsTW conductors.
                mySagCalculation.theConductor.wUnitWeight = Convert.ToDouble(condtrDataRow["TotalNominalWeight_lbpkft"]) / 1000;
                if (myModel.Conductor.ConductorProperty.IsTW)
                {
                    mySagCalculation.theConductor.wUnitWeight = mySagCalculation.theConductor.wUnitWeight * 2;
                }
                myModel.Conductor.ConductorProperty.wUnitWeight = mySagCalculation.theConductor.wUnitWeight;
                // The outer-strand polynomial coefficients a0 to a4 and c0 to c4 come from the
                // row.
                mySagCalculation.theConductor.outerStrand.a0 = Convert.ToDouble(condtrDataRow["A0_PSI"]);

                // OuterStrand and its polynomial are created together only when OuterStrand is
                // null; an existing OuterStrand must already have its polynomial.
                if (myModel.Conductor.ConductorProperty.OuterStrand == null)
                {
                    myModel.Conductor.ConductorProperty.OuterStrand = new ConductorPropertyOuterStrand();
                    myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial = new ConductorPropertyOuterStrandStreeStrainPolyNomial();
                }
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a0 = mySagCalculation.theConductor.outerStrand.a0;
                mySagCalculation.theConductor.outerStrand.a1 = Convert.ToDouble(condtrDataRow["A1_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a1 = mySagCalculation.theConductor.outerStrand.a1;
                mySagCalculation.theConductor.outerStrand.a2 = Convert.ToDouble(condtrDataRow["A2_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a2 = mySagCalculation.theConductor.outerStrand.a2;
                mySagCalculation.theConductor.outerStrand.a3 = Convert.ToDouble(condtrDataRow["A3_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a3 = mySagCalculation.theConductor.outerStrand.a3;
                mySagCalculation.theConductor.outerStrand.a4 = Convert.ToDouble(condtrDataRow["A4_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a4 = mySagCalculation.theConductor.outerStrand.a4;
                // a5 and a6 are not read from the row; the model gets whatever the engine's outer
                // strand already holds.
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a5 = mySagCalculation.theConductor.outerStrand.a5;
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a6 = mySagCalculation.theConductor.outerStrand.a6;

                // The final modulus comes straight from the row without conversion.
                mySagCalculation.theConductor.outerStrand.EfinalModulusElasticity = Convert.ToDouble(condtrDataRow["FinalElasticityAL_psiNet"]);
                myModel.Conductor.ConductorProperty.OuterStrand.EfinalModulusElasticity = mySagCalculation.theConductor.outerStrand.EfinalModulusElasticity;
                myModel.Conductor.ConductorProperty.OuterStrand.CTE = Convert.ToDouble(condtrDataRow["ThermalExpansionAL_F"]);
                // The per-Fahrenheit coefficient is multiplied by 9/5 and by 100; 1.0e-5 becomes
                // 1.8e-3.
                mySagCalculation.theConductor.outerStrand.CTE = 100 * (myModel.Conductor.ConductorProperty.OuterStrand.CTE * 9.0 / 5.0);
                myModel.Conductor.ConductorProperty.OuterStrand.CTEC = mySagCalculation.theConductor.outerStrand.CTE;

                // The outer-strand area goes only to the model; the engine is not given it here.
                myModel.Conductor.ConductorProperty.OuterStrand.OuterStrandArea = Convert.ToDouble(condtrDataRow["AreaAL_in2"]);


                mySagCalculation.theConductor.outerStrand.c0 = Convert.ToDouble(condtrDataRow["C0_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c0 = mySagCalculation.theConductor.outerStrand.c0;
                mySagCalculation.theConductor.outerStrand.c1 = Convert.ToDouble(condtrDataRow["C1_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c1 = mySagCalculation.theConductor.outerStrand.c1;
                mySagCalculation.theConductor.outerStrand.c2 = Convert.ToDouble(condtrDataRow["C2_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c2 = mySagCalculation.theConductor.outerStrand.c2;
                mySagCalculation.theConductor.outerStrand.c3 = Convert.ToDouble(condtrDataRow["C3_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c3 = mySagCalculation.theConductor.outerStrand.c3;
                mySagCalculation.theConductor.outerStrand.c4 = Convert.ToDouble(condtrDataRow["C4_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c4 = mySagCalculation.theConductor.outerStrand.c4;

                // CoreStrand follows the same create-on-demand rule as OuterStrand.
                if (myModel.Conductor.ConductorProperty.CoreStrand == null)
                {
                    myModel.Conductor.ConductorProperty.CoreStrand = new ConductorPropertyCoreStrand();
                    myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial = new ConductorPropertyCoreStrandStreeStrainPolyNomial();
                }

                // Core coefficients b0 to b4 and d0 to d4 come from the row; b5 and b6 are copied
                // back from the engine.
                mySagCalculation.theConductor.coreStrand.b0 = Convert.ToDouble(condtrDataRow["B0_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b0 = mySagCalculation.theConductor.coreStrand.b0;
                mySagCalculation.theConductor.coreStrand.b1 = Convert.ToDouble(condtrDataRow["B1_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b1 = mySagCalculation.theConductor.coreStrand.b1;
                mySagCalculation.theConductor.coreStrand.b2 = Convert.ToDouble(condtrDataRow["B2_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b2 = mySagCalculation.theConductor.coreStrand.b2;
                mySagCalculation.theConductor.coreStrand.b3 = Convert.ToDouble(condtrDataRow["B3_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b3 = mySagCalculation.theConductor.coreStrand.b3;
                mySagCalculation.theConductor.coreStrand.b4 = Convert.ToDouble(condtrDataRow["B4_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b4 = mySagCalculation.theConductor.coreStrand.b4;
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b5 = mySagCalculation.theConductor.coreStrand.b5;
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b6 = mySagCalculation.theConductor.coreStrand.b6;

                mySagCalculation.theConductor.coreStrand.EfinalModulusElasticity = Convert.ToDouble(condtrDataRow["FinalElasticityCore_psiNet"]);
                myModel.Conductor.ConductorProperty.CoreStrand.EfinalModulusElasticity = mySagCalculation.theConductor.coreStrand.EfinalModulusElasticity;
                // Core thermal expansion uses the same 9/5 and 100 scaling as the outer strand.
                myModel.Conductor.ConductorProperty.CoreStrand.CTE = Convert.ToDouble(condtrDataRow["ThermalExpansionCore_F"]);
                mySagCalculation.theConductor.coreStrand.CTE = 100 * (myModel.Conductor.ConductorProperty.CoreStrand.CTE * 9.0 / 5.0);
                myModel.Conductor.ConductorProperty.CoreStrand.CTEC = mySagCalculation.theConductor.coreStrand.CTE;

                // As with the outer strand, this area is stored only on the model.
                myModel.Conductor.ConductorProperty.CoreStrand.CoreStrandArea = Convert.ToDouble(condtrDataRow["AreaCore_in2"]);


                mySagCalculation.theConductor.coreStrand.d0 = Convert.ToDouble(condtrDataRow["D0_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d0 = mySagCalculation.theConductor.coreStrand.d0;
                mySagCalculation.theConductor.coreStrand.d1 = Convert.ToDouble(condtrDataRow["D1_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d1 = mySagCalculation.theConductor.coreStrand.d1;
                mySagCalculation.theConductor.coreStrand.d2 = Convert.ToDouble(condtrDataRow["D2_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d2 = mySagCalculation.theConductor.coreStrand.d2;
                mySagCalculation.theConductor.coreStrand.d3 = Convert.ToDouble(condtrDataRow["D3_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d3 = mySagCalculation.theConductor.coreStrand.d3;
                mySagCalculation.theConductor.coreStrand.d4 = Convert.ToDouble(condtrDataRow["D4_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d4 = mySagCalculation.theConductor.coreStrand.d4;


                // Collects the five criteria so the largest eR can be found with one query.
                List<CalcHaHbH.AutoSagginCriteria> autoSagCrList = new List<CalcHaHbH.AutoSagginCriteria>();

                // Both calculators share the initial installation's iteration limit for the
                // auto-sag runs.
                mySagCalculation.theInitialInstallCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.InitialInstallation.Iteration;
                mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.InitialInstallation.Iteration;

                // Each criterion gets its own calculator weather case, filled from the model by
                // copyModelWeatherToCalc.
                CalcHaHbH.WeatherCase installeTC = new CalcHaHbH.WeatherCase();
                installAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(installAutoSagCr);
                installAutoSagCr.theWeatherCase = installeTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase, installeTC);
                // PcntRTS is a fraction of rated strength, as convertTtlTesnToHrzn expects.
                installAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.PcntRTS;

                mySagCalculation.theInitialInstallCalc.TC = installAutoSagCr.theWeatherCase.WireTempT;
                // The installation weather may include wind or ice, so the effective weight can
                // exceed the bare weight.
                mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = installAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                // Converts the installation tension target into the starting H for the
                // calculation.
                mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(installAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                // This H is stored on the model before any solving; copycalcToModel overwrites it
                // later with the settled value or with zero.
                myModel.Conductor.OneCaseOfInstallation.InitialInstallation.H.Value = mySagCalculation.theInitialInstallCalc.H;

                // Settles the initial installation at the installation criterion; its er is the
                // candidate reference strain for this criterion.
                mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                installAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.CalcResult = new AllCalculationType();
                // recordMaxValue is false, so the auto-sag candidates do not affect the model's
                // maxima.
                this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.CalcResult, mySagCalculation.theInitialInstallCalc, false);


                // The ice, low, high and gust criteria are always built, even without
                // auto-sagging, because later cases use their weather loads.
                CalcHaHbH.WeatherCase IceTC = new CalcHaHbH.WeatherCase();
                this.IceAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(this.IceAutoSagCr);
                this.IceAutoSagCr.theWeatherCase = IceTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase, IceTC);
                this.IceAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS;

                CalcHaHbH.WeatherCase LowTempTC = new CalcHaHbH.WeatherCase();
                this.LowTempAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(this.LowTempAutoSagCr);
                this.LowTempAutoSagCr.theWeatherCase = LowTempTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase, LowTempTC);
                this.LowTempAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.PcntRTS;


                CalcHaHbH.WeatherCase highTempTC = new CalcHaHbH.WeatherCase();
                this.HighTempAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(this.HighTempAutoSagCr);
                this.HighTempAutoSagCr.theWeatherCase = highTempTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase, highTempTC);
                this.HighTempAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.PcntRTS;

                CalcHaHbH.WeatherCase GustTC = new CalcHaHbH.WeatherCase();
                this.GustAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(this.GustAutoSagCr);
                this.GustAutoSagCr.theWeatherCase = GustTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase, GustTC);
                this.GustAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.PcntRTS;

                // The check is a case-sensitive substring match, so "Yes" anywhere in the setting
                // turns auto-sagging on and "yes" does not.
                if (myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.UseAutoSagging.Contains("Yes"))
                {

                    // Each criterion is solved in turn with theInitialInstallCalc at its own
                    // temperature, weight and tension target; its eR is saved before the next run
                    // overwrites the calculator.
                    mySagCalculation.theInitialInstallCalc.TC = this.LowTempAutoSagCr.theWeatherCase.WireTempT;
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = this.LowTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                    mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(this.LowTempAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                    mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                    LowTempAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                    myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.CalcResult = new AllCalculationType();
                    // Each criterion's result is saved on its own CalcResult so its achieved
                    // fraction can be compared with its target below.
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.CalcResult, mySagCalculation.theInitialInstallCalc, false);



                    mySagCalculation.theInitialInstallCalc.TC = this.HighTempAutoSagCr.theWeatherCase.WireTempT;
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = this.HighTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                    mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(this.HighTempAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                    mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                    HighTempAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                    myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.CalcResult = new AllCalculationType();
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.CalcResult, mySagCalculation.theInitialInstallCalc, false);



                    mySagCalculation.theInitialInstallCalc.TC = this.GustAutoSagCr.theWeatherCase.WireTempT;
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = this.GustAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                    mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(this.GustAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                    mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                    GustAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                    myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.CalcResult = new AllCalculationType();
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.CalcResult, mySagCalculation.theInitialInstallCalc, false);




                    mySagCalculation.theInitialInstallCalc.TC = this.IceAutoSagCr.theWeatherCase.WireTempT;
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = this.IceAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                    mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(this.IceAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                    mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                    IceAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                    myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.CalcResult = new AllCalculationType();
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.CalcResult, mySagCalculation.theInitialInstallCalc, false);
                    


                    // Puts the calculator back on bare weight; the install temperature is restored
                    // on the next line.
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight; // repeated to send it back to bare mode
                    // controlling autosag find out from each AutoSaggingCriteria.PcntRTS
                    // but only after knowing problem with evaluation for 100% wind

                    // this is the initial install case - the temp is installation temperature


                    mySagCalculation.theInitialInstallCalc.TC = installAutoSagCr.theWeatherCase.WireTempT;

                    // Tolerance on the fraction of rated strength: a target of 0.2 with a result
                    // of 0.19996 differs by 0.00004 and counts as reached.
                    double diff = 0.00005;

                    // Each flag records whether its criterion hit its own tension target.
                    bool installAutoIsConverged = false;
                    bool lowTAutoIsConverged = false;
                    bool highTAutoIsConverged = false;
                    bool iceAutoIsConverged = false;
                    bool gustAutoIsConverged = false;

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.PcntRTS) <= diff)
                    {
                        installAutoIsConverged = true;
                        
                    }

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.PcntRTS) <= diff)
                    {
                        lowTAutoIsConverged = true;
                        
                    }

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.PcntRTS) <= diff)
                    {
                        highTAutoIsConverged = true;
                        
                    }

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS) <= diff)
                    {
                        iceAutoIsConverged = true;

                    }

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.PcntRTS) <= diff)
                    {
                        gustAutoIsConverged = true;
                        
                    }

                    // All five criteria must reach their targets; if any misses, the ice case is
                    // used by default in the else block.
                    if(installAutoIsConverged&&lowTAutoIsConverged&&iceAutoIsConverged&&gustAutoIsConverged&&highTAutoIsConverged)
                    {
                        // The largest eR among the five candidates marks the controlling
                        // criterion.
                        double maxControllerEr = (from autosagcri in autoSagCrList
                                              select autosagcri.eR).Max();

                        // The chain is checked in order installation, low, high, gust, ice, so
                        // ties go to the earlier one: with low and ice both at the maximum, low is
                        // chosen.
                        if (installAutoSagCr.eR >= maxControllerEr)
                        {
                            // installeTC is the same object as installAutoSagCr.theWeatherCase.
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = installeTC; // not called installAutoSagCr .theWeatherCase;
                            // Zero before-load strains mean the controlling run starts from an
                            // unloaded wire.
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            // The winner's er goes into both calculators so the final run and
                            // every later case use the same reference strain.
                            mySagCalculation.theInitialInstallCalc.er = installAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = installAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            // The final run uses bare weight at the install temperature, giving
                            // the installed state under the controlling strain.
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation

                            // Only the winner is flagged; IsControlling on the other criteria is
                            // not reset here.
                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.IsControlling = 1;
                        }
                        else if (LowTempAutoSagCr.eR >= maxControllerEr)
                        {
                            // Same steps as the installation branch, with the low-temperature
                            // criterion's weather and eR.
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = LowTempTC;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = LowTempAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = LowTempAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation

                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.IsControlling = 1;
                        }
                        else if (HighTempAutoSagCr.eR >= maxControllerEr)
                        {
                            // Same steps, with the high-temperature criterion.
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = highTempTC;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = HighTempAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = HighTempAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation
                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.IsControlling = 1;
                        }
                        else if (GustAutoSagCr.eR >= maxControllerEr)
                        {
                            // Same steps, with the gust criterion.
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = GustTC;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = GustAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = GustAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation
                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.IsControlling = 1;
                        }
                        else if (IceAutoSagCr.eR >= maxControllerEr)
                        {
                            // Same steps, with the ice criterion.
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = IceTC;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = IceAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = IceAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation
                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.IsControlling = 1;
                        }
                    }  // widce pcent ra check completed if ends
                    else // no reason to prefer ice case over wind - but we take
                    {
                        // Fallback when any target was missed: the ice criterion controls and its
                        // model description records that it was chosen by default.
                        mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = IceTC;
                        CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                        beforeLoadCondition.eam = 0.0;
                        beforeLoadCondition.eap = 0.0;
                        beforeLoadCondition.ebm = 0.0;
                        beforeLoadCondition.ebp = 0.0;
                        mySagCalculation.theInitialInstallCalc.er = IceAutoSagCr.eR;
                        mySagCalculation.theSagAtGivenTCalc.er = IceAutoSagCr.eR;
                        mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                        mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                        mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                        mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation
                        myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.IsControlling = 1;
                        myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.Description = "Wind Ice Defaulted";
                    } // widce pcent ra check end of else block
                    // The controlling sag-at-temperature results are copied back into
                    // theInitialInstallCalc, because every later case reads the initial
                    // installation calculator.
                    mySagCalculation.theInitialInstallCalc.ea = mySagCalculation.theSagAtGivenTCalc.ea;
                    mySagCalculation.theInitialInstallCalc.eaT = mySagCalculation.theSagAtGivenTCalc.eaT;
                    mySagCalculation.theInitialInstallCalc.eb = mySagCalculation.theSagAtGivenTCalc.eb;
                    mySagCalculation.theInitialInstallCalc.ebT = mySagCalculation.theSagAtGivenTCalc.ebT;
                    mySagCalculation.theInitialInstallCalc.eS = mySagCalculation.theSagAtGivenTCalc.eS;
                    mySagCalculation.theInitialInstallCalc.H = mySagCalculation.theSagAtGivenTCalc.H;
                    mySagCalculation.theInitialInstallCalc.Ha0 = mySagCalculation.theSagAtGivenTCalc.Ha0;
                    mySagCalculation.theInitialInstallCalc.Ha5 = mySagCalculation.theSagAtGivenTCalc.Ha5;
                    mySagCalculation.theInitialInstallCalc.Hae = mySagCalculation.theSagAtGivenTCalc.Hae;
                    mySagCalculation.theInitialInstallCalc.Halb = mySagCalculation.theSagAtGivenTCalc.Halb;
                    mySagCalculation.theInitialInstallCalc.Hap = mySagCalculation.theSagAtGivenTCalc.Hap;
                    mySagCalculation.theInitialInstallCalc.Hb0 = mySagCalculation.theSagAtGivenTCalc.Hb0;
                    mySagCalculation.theInitialInstallCalc.Hb5 = mySagCalculation.theSagAtGivenTCalc.Hb5;
                    mySagCalculation.theInitialInstallCalc.Hbe = mySagCalculation.theSagAtGivenTCalc.Hbe;
                    mySagCalculation.theInitialInstallCalc.Hblb = mySagCalculation.theSagAtGivenTCalc.Hblb;
                    mySagCalculation.theInitialInstallCalc.Hbp = mySagCalculation.theSagAtGivenTCalc.Hbp;
                    mySagCalculation.theInitialInstallCalc.MaxIteration = mySagCalculation.theSagAtGivenTCalc.MaxIteration;
                    mySagCalculation.theInitialInstallCalc.Sag = mySagCalculation.theSagAtGivenTCalc.Sag;
                    mySagCalculation.theInitialInstallCalc.TargetConvergence = mySagCalculation.theSagAtGivenTCalc.TargetConvergence;
                    mySagCalculation.theInitialInstallCalc.TotalTension = mySagCalculation.theSagAtGivenTCalc.TotalTension;
                    // Before-load strains are zero, matching the unloaded start of the controlling
                    // run.
                    mySagCalculation.theInitialInstallCalc.valBfLoading.eam = 0.0;
                    mySagCalculation.theInitialInstallCalc.valBfLoading.eap = 0.0;
                    mySagCalculation.theInitialInstallCalc.valBfLoading.ebm = 0.0;
                    mySagCalculation.theInitialInstallCalc.valBfLoading.ebp = 0.0;
                    // These after-load strains are the starting state for knee point, wind/ice,
                    // max-sag temperature and creep.
                    mySagCalculation.theInitialInstallCalc.valAftLoading.eam = mySagCalculation.theSagAtGivenTCalc.valAftLoading.eam;
                    mySagCalculation.theInitialInstallCalc.valAftLoading.eap = mySagCalculation.theSagAtGivenTCalc.valAftLoading.eap;
                    mySagCalculation.theInitialInstallCalc.valAftLoading.ebm = mySagCalculation.theSagAtGivenTCalc.valAftLoading.ebm;
                    mySagCalculation.theInitialInstallCalc.valAftLoading.ebp = mySagCalculation.theSagAtGivenTCalc.valAftLoading.ebp;

                    // Inclined-span end values are copied only for positive inclination; XM, XD
                    // and hD are not copied here.
                    if (mySagCalculation.theConductor.Sinclination > 0)
                    {
                        mySagCalculation.theInitialInstallCalc.XL = mySagCalculation.theSagAtGivenTCalc.XL; 
                        mySagCalculation.theInitialInstallCalc.XR = mySagCalculation.theSagAtGivenTCalc.XR;
                        mySagCalculation.theInitialInstallCalc.DL = mySagCalculation.theSagAtGivenTCalc.DL; 
                        mySagCalculation.theInitialInstallCalc.DR = mySagCalculation.theSagAtGivenTCalc.DR;
                        mySagCalculation.theInitialInstallCalc.TL = mySagCalculation.theSagAtGivenTCalc.TL;
                        mySagCalculation.theInitialInstallCalc.TR = mySagCalculation.theSagAtGivenTCalc.TR;
                        
                    }

                }

                // Without auto-sagging this is the installation weather weight from the first run;
                // with auto-sagging it is the bare weight.
                myModel.Conductor.OneCaseOfInstallation.InitialInstallation.effectiveWeight.Value = mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc;
                // Unlike the candidates, the final installation result counts toward the model's
                // maxima.
                this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.InitialInstallation, mySagCalculation.theInitialInstallCalc, true);
                
                // Stringing chart needs only the initial installation's er, so it can run first.
                this.performStringChartCalc();

                // The first after-load table starts from the initial installation's after-load
                // strains.
                this.performAfterLoadCalc(myModel.Conductor.OneCaseOfInstallation.AfterLoadCalc, mySagCalculation.theInitialInstallCalc.valAftLoading);

                this.performKneePointAftInstallConditionCalc(); // after after load calc - but if load calc did not resolve not a lot of light wind with less sag -- tension we are assuming can be used with it

                // The ice weather case drives the wind/ice sag calculation.
                this.performWindIceCalc(IceTC);

                // The second after-load table starts from the wind/ice after-load strains, so it
                // must follow performWindIceCalc.
                if (myModel.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc != null && myModel.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc.AfterLoadCalcInput.Iteration > 0)
                {
                    this.performAfterLoadCalc(myModel.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc,mySagCalculation.theWindandIceLoadSagCalc.valAftLoading);
                }
                this.performTempAtMaxSagCalc();

                // The three operating-temperature cases each reuse theSagAtGivenTCalc, seeded with
                // the initial installation's H and after-load strains.
                if (myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps != null && myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps.Iteration > 0)
                {
                    mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                    mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight;
                    mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps.TC;
                    // H from the initial installation is the calculator's starting value.
                    mySagCalculation.theSagAtGivenTCalc.H = mySagCalculation.theInitialInstallCalc.H;
                    mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps.Iteration;
                    mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                    mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                    myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps.effectiveWeight.Value = mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc;
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps, mySagCalculation.theSagAtGivenTCalc, false);
                }

                // This block does not set effectiveWeightForCalc, so the weight left in
                // theSagAtGivenTCalc by the previous case is used.
                if (myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature != null && myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature.Iteration > 0)
                {
                    // One degree is subtracted, as for the maximum operating temperature.
                    mySagCalculation.theSagAtGivenTCalc.TC = Convert.ToDouble(condtrDataRow["RatedOpTemp_C"])-1.0; //mvp
                    // The temperature used is written to the model so the result shows the
                    // one-degree reduction.
                    myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature.TC = mySagCalculation.theSagAtGivenTCalc.TC;
                    mySagCalculation.theSagAtGivenTCalc.H = mySagCalculation.theInitialInstallCalc.H;
                    mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature.Iteration;
                    mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                    mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                    mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                    myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature.effectiveWeight.Value = mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc;
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature, mySagCalculation.theSagAtGivenTCalc, false);
                }


                if (myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature != null && myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature.Iteration > 0)
                {
                    // Uses the lowered maximum operating temperature from above; er and weight
                    // carry over from the previous case.
                    mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.ConductorProperty.MaxOperTempr;
                    myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature.TC = mySagCalculation.theSagAtGivenTCalc.TC;
                    mySagCalculation.theSagAtGivenTCalc.H = mySagCalculation.theInitialInstallCalc.H;
                    mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature.Iteration;
                    mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                    mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                    myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature.effectiveWeight.Value = mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc;
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature, mySagCalculation.theSagAtGivenTCalc, false);
                }

                // Creep runs last, because it reads WindIceAndColdTSag.ValueAfterLoading, which
                // performWindIceCalc fills. If that value is null, performCreep uses the installed
                // post-load strain instead.
                this.performCreep();

                // The writer is flushed and closed; the engine created for this run is not used
                // again.
                LoggerWriter.Flush();
                LoggerWriter.Close();

                // The same model object that was passed in, now holding all results.
                return myModel;
            }
        }


        // compareing look at the above code which has been in use for a longtime
        public ACCCSagCalc performCalc_orig(ACCCSagCalc modelin)
        {
            // Runs the same case sequence as performCalc with these differences. The conductor is
            // read through a parameterized SQL query, and null is returned unless exactly one row
            // matches. Properties are not scaled for IsTW. No stringing chart is produced. The
            // rated-temperature column is read by a different name. Creep still runs last.
            myModel = modelin;
            LogFileOutFullPath = modelin.OutputDirectory;

            if (!Directory.Exists(LogFileOutFullPath))
                Directory.CreateDirectory(LogFileOutFullPath);

            LogFileOutFullPath = LogFileOutFullPath + Path.DirectorySeparatorChar.ToString() + DateTime.Now.ToString("MM.dd.yyyy.hh.mm.ss") + ".log";

            LoggerWriter = new StreamWriter(LogFileOutFullPath, true);

            mySagCalculation = new CalcHaHbH(LoggerWriter);

            {
                
                // user related queries

                string setValueString = "select * from ConductorProperty where [ConcantenatedConductorName]=@testnam";

                // The query is built each run; no row is cached in condtrDataRow.
                SqlCeCommand SCmdObj = new SqlCeCommand(setValueString, this.coductorDB);
                SCmdObj.Parameters.Add("@testnam", SqlDbType.NVarChar);
                SqlCeDataAdapter SAdptrObj = new SqlCeDataAdapter(SCmdObj);
                SqlCeCommandBuilder SCmdBuilderObj = new SqlCeCommandBuilder(SAdptrObj);



                DataTable dt = new DataTable();

                // The model's name is trimmed before it is bound to the parameter.
                SCmdObj.Parameters["@testnam"].Value = myModel.Conductor.Name.Trim();

                SAdptrObj.Fill(dt);

                // Zero rows or several rows both stop the run.
                if (dt.Rows.Count != 1)
                {
                    // Callers must check for null; no results are written to the model on this
                    // path.
                    return null;
                }

                // The row is held in a local and used only during this run.
                DataRow dr = dt.Rows[0];

                // conversion between stored db units of conductoprop to internal units of calc -- sag properties like templ pt  eff wt 
                // modules has its own unit which is stored so no conversion nedd too since it is on a per modular basis not on a per calc basis
                // internal calc is the same as the input ctrl - inch  n deg-c
                // but if these units are not the same coversions will be needed



                mySagCalculation.theConductor.Name = myModel.Conductor.Name;
                if (myModel.Conductor.ConductorProperty == null)
                {
                    myModel.Conductor.ConductorProperty = new ConductorProperty();
                }
                // Area, diameter, strength and weight are taken as stored, with no IsTW scaling.
                mySagCalculation.theConductor.AConductorArea = Convert.ToDouble(dr["TotalArea_in2"]);
                myModel.Conductor.ConductorProperty.AConductorArea = mySagCalculation.theConductor.AConductorArea;
                mySagCalculation.theConductor.OutsideDiameter = Convert.ToDouble(dr["NominalOd_in"]);
                myModel.Conductor.ConductorProperty.OutsieDiameter = mySagCalculation.theConductor.OutsideDiameter;
                myModel.Conductor.ConductorProperty.Name = mySagCalculation.theConductor.Name;
                mySagCalculation.theConductor.RTSUltimateTension = Convert.ToDouble(dr["TotalRTS_lbf"]);
                myModel.Conductor.ConductorProperty.RTSUltimateTension = mySagCalculation.theConductor.RTSUltimateTension;
                myModel.Conductor.ConductorProperty.MaxOperTempr = Convert.ToDouble(dr["MaxOpTemp_C"]) - 1.0; //mvp -1 
                if (myModel.Conductor.ConductorProperty.MaxOperTempr <= 0) myModel.Conductor.ConductorProperty.MaxOperTempr = 60; // 100s of the db got no value

                mySagCalculation.theConductor.Sspan = myModel.InstallCondition.Sspan;
                mySagCalculation.theConductor.Sinclination = myModel.InstallCondition.Sincline;
                mySagCalculation.theConductor.TR_RefT = Convert.ToDouble(dr["WireFileRefTemp_C"]);
                myModel.Conductor.ConductorProperty.TR_RefT = mySagCalculation.theConductor.TR_RefT;
                myModel.Conductor.TR_RefT = mySagCalculation.theConductor.TR_RefT;
                mySagCalculation.theConductor.wUnitWeight = Convert.ToDouble(dr["TotalNominalWeight_lbpkft"]) / 1000;
                myModel.Conductor.ConductorProperty.wUnitWeight = mySagCalculation.theConductor.wUnitWeight;
                mySagCalculation.theConductor.outerStrand.a0 = Convert.ToDouble(dr["A0_PSI"]);

                if (myModel.Conductor.ConductorProperty.OuterStrand == null)
                {
                    myModel.Conductor.ConductorProperty.OuterStrand = new ConductorPropertyOuterStrand();
                    myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial = new ConductorPropertyOuterStrandStreeStrainPolyNomial();
                }
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a0 = mySagCalculation.theConductor.outerStrand.a0;
                mySagCalculation.theConductor.outerStrand.a1 = Convert.ToDouble(dr["A1_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a1 = mySagCalculation.theConductor.outerStrand.a1;
                mySagCalculation.theConductor.outerStrand.a2 = Convert.ToDouble(dr["A2_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a2 = mySagCalculation.theConductor.outerStrand.a2;
                mySagCalculation.theConductor.outerStrand.a3 = Convert.ToDouble(dr["A3_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a3 = mySagCalculation.theConductor.outerStrand.a3;
                mySagCalculation.theConductor.outerStrand.a4 = Convert.ToDouble(dr["A4_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a4 = mySagCalculation.theConductor.outerStrand.a4;
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a5 = mySagCalculation.theConductor.outerStrand.a5;
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.a6 = mySagCalculation.theConductor.outerStrand.a6;

                mySagCalculation.theConductor.outerStrand.EfinalModulusElasticity = Convert.ToDouble(dr["FinalElasticityAL_psiNet"]);
                myModel.Conductor.ConductorProperty.OuterStrand.EfinalModulusElasticity = mySagCalculation.theConductor.outerStrand.EfinalModulusElasticity;
                myModel.Conductor.ConductorProperty.OuterStrand.CTE = Convert.ToDouble(dr["ThermalExpansionAL_F"]);
                mySagCalculation.theConductor.outerStrand.CTE = 100*(myModel.Conductor.ConductorProperty.OuterStrand.CTE*9.0 / 5.0);
                myModel.Conductor.ConductorProperty.OuterStrand.CTEC = mySagCalculation.theConductor.outerStrand.CTE;

                myModel.Conductor.ConductorProperty.OuterStrand.OuterStrandArea = Convert.ToDouble(dr["AreaAL_in2"]);


                mySagCalculation.theConductor.outerStrand.c0 = Convert.ToDouble(dr["C0_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c0 = mySagCalculation.theConductor.outerStrand.c0;
                mySagCalculation.theConductor.outerStrand.c1 = Convert.ToDouble(dr["C1_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c1 = mySagCalculation.theConductor.outerStrand.c1;
                mySagCalculation.theConductor.outerStrand.c2 = Convert.ToDouble(dr["C2_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c2 = mySagCalculation.theConductor.outerStrand.c2;
                mySagCalculation.theConductor.outerStrand.c3 = Convert.ToDouble(dr["C3_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c3 = mySagCalculation.theConductor.outerStrand.c3;
                mySagCalculation.theConductor.outerStrand.c4 = Convert.ToDouble(dr["C4_PSI"]);
                myModel.Conductor.ConductorProperty.OuterStrand.StreeStrainPolyNomial.c4 = mySagCalculation.theConductor.outerStrand.c4;

                if (myModel.Conductor.ConductorProperty.CoreStrand == null)
                {
                    myModel.Conductor.ConductorProperty.CoreStrand = new ConductorPropertyCoreStrand();
                    myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial = new ConductorPropertyCoreStrandStreeStrainPolyNomial();
                }

                mySagCalculation.theConductor.coreStrand.b0 = Convert.ToDouble(dr["B0_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b0 = mySagCalculation.theConductor.coreStrand.b0;
                mySagCalculation.theConductor.coreStrand.b1 = Convert.ToDouble(dr["B1_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b1 = mySagCalculation.theConductor.coreStrand.b1;
                mySagCalculation.theConductor.coreStrand.b2 = Convert.ToDouble(dr["B2_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b2 = mySagCalculation.theConductor.coreStrand.b2;
                mySagCalculation.theConductor.coreStrand.b3 = Convert.ToDouble(dr["B3_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b3 = mySagCalculation.theConductor.coreStrand.b3;
                mySagCalculation.theConductor.coreStrand.b4 = Convert.ToDouble(dr["B4_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b4 = mySagCalculation.theConductor.coreStrand.b4;
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b5 = mySagCalculation.theConductor.coreStrand.b5;
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.b6 = mySagCalculation.theConductor.coreStrand.b6;

                mySagCalculation.theConductor.coreStrand.EfinalModulusElasticity = Convert.ToDouble(dr["FinalElasticityCore_psiNet"]);
                myModel.Conductor.ConductorProperty.CoreStrand.EfinalModulusElasticity = mySagCalculation.theConductor.coreStrand.EfinalModulusElasticity;
                myModel.Conductor.ConductorProperty.CoreStrand.CTE = Convert.ToDouble(dr["ThermalExpansionCore_F"]);
                mySagCalculation.theConductor.coreStrand.CTE = 100 * (myModel.Conductor.ConductorProperty.CoreStrand.CTE * 9.0 / 5.0);
                myModel.Conductor.ConductorProperty.CoreStrand.CTEC = mySagCalculation.theConductor.coreStrand.CTE;

                myModel.Conductor.ConductorProperty.CoreStrand.CoreStrandArea = Convert.ToDouble(dr["AreaCore_in2"]);


                mySagCalculation.theConductor.coreStrand.d0 = Convert.ToDouble(dr["D0_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d0 = mySagCalculation.theConductor.coreStrand.d0;
                mySagCalculation.theConductor.coreStrand.d1 = Convert.ToDouble(dr["D1_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d1 = mySagCalculation.theConductor.coreStrand.d1;
                mySagCalculation.theConductor.coreStrand.d2 = Convert.ToDouble(dr["D2_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d2 = mySagCalculation.theConductor.coreStrand.d2;
                mySagCalculation.theConductor.coreStrand.d3 = Convert.ToDouble(dr["D3_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d3 = mySagCalculation.theConductor.coreStrand.d3;
                mySagCalculation.theConductor.coreStrand.d4 = Convert.ToDouble(dr["D4_PSI"]);
                myModel.Conductor.ConductorProperty.CoreStrand.StreeStrainPolyNomial.d4 = mySagCalculation.theConductor.coreStrand.d4;


                List<CalcHaHbH.AutoSagginCriteria> autoSagCrList = new List<CalcHaHbH.AutoSagginCriteria>();

                mySagCalculation.theInitialInstallCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.InitialInstallation.Iteration;
                mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.InitialInstallation.Iteration;

                CalcHaHbH.WeatherCase installeTC = new CalcHaHbH.WeatherCase();
                installAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(installAutoSagCr);
                installAutoSagCr.theWeatherCase = installeTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.theWeatherCase, installeTC);
                installAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.PcntRTS;

                mySagCalculation.theInitialInstallCalc.TC = installAutoSagCr.theWeatherCase.WireTempT;
                mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = installAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(installAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                myModel.Conductor.OneCaseOfInstallation.InitialInstallation.H.Value = mySagCalculation.theInitialInstallCalc.H;

                mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                installAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.CalcResult = new AllCalculationType();
                this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.CalcResult, mySagCalculation.theInitialInstallCalc, false);


                CalcHaHbH.WeatherCase IceTC = new CalcHaHbH.WeatherCase();
                this.IceAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(this.IceAutoSagCr);
                this.IceAutoSagCr.theWeatherCase = IceTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase, IceTC);
                this.IceAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS;

                CalcHaHbH.WeatherCase LowTempTC = new CalcHaHbH.WeatherCase();
                this.LowTempAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(this.LowTempAutoSagCr);
                this.LowTempAutoSagCr.theWeatherCase = LowTempTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.theWeatherCase, LowTempTC);
                this.LowTempAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.PcntRTS;


                CalcHaHbH.WeatherCase highTempTC = new CalcHaHbH.WeatherCase();
                this.HighTempAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(this.HighTempAutoSagCr);
                this.HighTempAutoSagCr.theWeatherCase = highTempTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.theWeatherCase, highTempTC);
                this.HighTempAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.PcntRTS;

                CalcHaHbH.WeatherCase GustTC = new CalcHaHbH.WeatherCase();
                this.GustAutoSagCr = new CalcHaHbH.AutoSagginCriteria();
                autoSagCrList.Add(this.GustAutoSagCr);
                this.GustAutoSagCr.theWeatherCase = GustTC;
                copyModelWeatherToCalc(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.theWeatherCase, GustTC);
                this.GustAutoSagCr.PcntRTS = myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.PcntRTS;

                // Auto-sagging uses the same selection rules as in performCalc.
                if (myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.UseAutoSagging.Contains("Yes"))
                {

                    mySagCalculation.theInitialInstallCalc.TC = this.LowTempAutoSagCr.theWeatherCase.WireTempT;
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = this.LowTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                    mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(this.LowTempAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                    mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                    LowTempAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                    myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.CalcResult = new AllCalculationType();
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.CalcResult, mySagCalculation.theInitialInstallCalc, false);



                    mySagCalculation.theInitialInstallCalc.TC = this.HighTempAutoSagCr.theWeatherCase.WireTempT;
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = this.HighTempAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                    mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(this.HighTempAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                    mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                    HighTempAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                    myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.CalcResult = new AllCalculationType();
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.CalcResult, mySagCalculation.theInitialInstallCalc, false);



                    mySagCalculation.theInitialInstallCalc.TC = this.GustAutoSagCr.theWeatherCase.WireTempT;
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = this.GustAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                    mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(this.GustAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                    mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                    GustAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                    myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.CalcResult = new AllCalculationType();
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.CalcResult, mySagCalculation.theInitialInstallCalc, false);




                    mySagCalculation.theInitialInstallCalc.TC = this.IceAutoSagCr.theWeatherCase.WireTempT;
                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = this.IceAutoSagCr.theWeatherCase.calculateEffectiveWindAndIceLoad(mySagCalculation.theConductor.OutsideDiameter, mySagCalculation.theConductor.wUnitWeight);
                    mySagCalculation.theInitialInstallCalc.H = this.convertTtlTesnToHrzn(this.IceAutoSagCr.PcntRTS, mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc);
                    mySagCalculation.theInitialInstallCalc.DoCalcInitialInstallationEa();
                    IceAutoSagCr.eR = mySagCalculation.theInitialInstallCalc.er;
                    myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.CalcResult = new AllCalculationType();
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.CalcResult, mySagCalculation.theInitialInstallCalc, false);
                    


                    mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight; // repeated to send it back to bare mode
                    // controlling autosag find out from each AutoSaggingCriteria.PcntRTS
                    // but only after knowing problem with evaluation for 100% wind

                    // this is the initial install case - the temp is installation temperature


                    mySagCalculation.theInitialInstallCalc.TC = installAutoSagCr.theWeatherCase.WireTempT;

                    double diff = 0.00005;

                    bool installAutoIsConverged = false;
                    bool lowTAutoIsConverged = false;
                    bool highTAutoIsConverged = false;
                    bool iceAutoIsConverged = false;
                    bool gustAutoIsConverged = false;

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.PcntRTS) <= diff)
                    {
                        installAutoIsConverged = true;
                        
                    }

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.PcntRTS) <= diff)
                    {
                        lowTAutoIsConverged = true;
                        
                    }

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.PcntRTS) <= diff)
                    {
                        highTAutoIsConverged = true;
                        
                    }

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.PcntRTS) <= diff)
                    {
                        iceAutoIsConverged = true;

                    }

                    if (Math.Abs(myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.CalcResult.currentPcentRTS - myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.PcntRTS) <= diff)
                    {
                        gustAutoIsConverged = true;
                        
                    }

                    if(installAutoIsConverged&&lowTAutoIsConverged&&iceAutoIsConverged&&gustAutoIsConverged&&highTAutoIsConverged)
                    {
                        double maxControllerEr = (from autosagcri in autoSagCrList
                                              select autosagcri.eR).Max();

                        if (installAutoSagCr.eR >= maxControllerEr)
                        {
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = installeTC; // not called installAutoSagCr .theWeatherCase;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = installAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = installAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation

                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.Installation.IsControlling = 1;
                        }
                        else if (LowTempAutoSagCr.eR >= maxControllerEr)
                        {
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = LowTempTC;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = LowTempAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = LowTempAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation

                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.LowTemperature.IsControlling = 1;
                        }
                        else if (HighTempAutoSagCr.eR >= maxControllerEr)
                        {
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = highTempTC;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = HighTempAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = HighTempAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation
                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.HighTemperature.IsControlling = 1;
                        }
                        else if (GustAutoSagCr.eR >= maxControllerEr)
                        {
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = GustTC;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = GustAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = GustAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation
                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.GustLoad.IsControlling = 1;
                        }
                        else if (IceAutoSagCr.eR >= maxControllerEr)
                        {
                            mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = IceTC;
                            CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                            beforeLoadCondition.eam = 0.0;
                            beforeLoadCondition.eap = 0.0;
                            beforeLoadCondition.ebm = 0.0;
                            beforeLoadCondition.ebp = 0.0;
                            mySagCalculation.theInitialInstallCalc.er = IceAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.er = IceAutoSagCr.eR;
                            mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                            mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                            mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                            mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation
                            myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.IsControlling = 1;
                        }
                    }  // widce pcent ra check completed if ends
                    else // no reason to prefer ice case over wind - but we take
                    {
                        mySagCalculation.theInitialInstallCalc.dominatedWeatherCase = IceTC;
                        CalcHaHbH.StrainLoadingValue beforeLoadCondition = new CalcHaHbH.StrainLoadingValue();
                        beforeLoadCondition.eam = 0.0;
                        beforeLoadCondition.eap = 0.0;
                        beforeLoadCondition.ebm = 0.0;
                        beforeLoadCondition.ebp = 0.0;
                        mySagCalculation.theInitialInstallCalc.er = IceAutoSagCr.eR;
                        mySagCalculation.theSagAtGivenTCalc.er = IceAutoSagCr.eR;
                        mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(beforeLoadCondition); // load cond before cond change
                        mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = myModel.Conductor.ConductorProperty.wUnitWeight; // currently no load condition alters this, may chabge enhance later
                        mySagCalculation.theSagAtGivenTCalc.TC = mySagCalculation.theInitialInstallCalc.TC;
                        mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT(); // proper calculation
                        myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.IsControlling = 1;
                        myModel.Conductor.OneCaseOfInstallation.AutoSaggingCriteria.IceLoad.theWeatherCase.Description = "Wind Ice Defaulted";
                    } // widce pcent ra check end of else block
                    mySagCalculation.theInitialInstallCalc.ea = mySagCalculation.theSagAtGivenTCalc.ea;
                    mySagCalculation.theInitialInstallCalc.eaT = mySagCalculation.theSagAtGivenTCalc.eaT;
                    mySagCalculation.theInitialInstallCalc.eb = mySagCalculation.theSagAtGivenTCalc.eb;
                    mySagCalculation.theInitialInstallCalc.ebT = mySagCalculation.theSagAtGivenTCalc.ebT;
                    mySagCalculation.theInitialInstallCalc.eS = mySagCalculation.theSagAtGivenTCalc.eS;
                    mySagCalculation.theInitialInstallCalc.H = mySagCalculation.theSagAtGivenTCalc.H;
                    mySagCalculation.theInitialInstallCalc.Ha0 = mySagCalculation.theSagAtGivenTCalc.Ha0;
                    mySagCalculation.theInitialInstallCalc.Ha5 = mySagCalculation.theSagAtGivenTCalc.Ha5;
                    mySagCalculation.theInitialInstallCalc.Hae = mySagCalculation.theSagAtGivenTCalc.Hae;
                    mySagCalculation.theInitialInstallCalc.Halb = mySagCalculation.theSagAtGivenTCalc.Halb;
                    mySagCalculation.theInitialInstallCalc.Hap = mySagCalculation.theSagAtGivenTCalc.Hap;
                    mySagCalculation.theInitialInstallCalc.Hb0 = mySagCalculation.theSagAtGivenTCalc.Hb0;
                    mySagCalculation.theInitialInstallCalc.Hb5 = mySagCalculation.theSagAtGivenTCalc.Hb5;
                    mySagCalculation.theInitialInstallCalc.Hbe = mySagCalculation.theSagAtGivenTCalc.Hbe;
                    mySagCalculation.theInitialInstallCalc.Hblb = mySagCalculation.theSagAtGivenTCalc.Hblb;
                    mySagCalculation.theInitialInstallCalc.Hbp = mySagCalculation.theSagAtGivenTCalc.Hbp;
                    mySagCalculation.theInitialInstallCalc.MaxIteration = mySagCalculation.theSagAtGivenTCalc.MaxIteration;
                    mySagCalculation.theInitialInstallCalc.Sag = mySagCalculation.theSagAtGivenTCalc.Sag;
                    mySagCalculation.theInitialInstallCalc.TargetConvergence = mySagCalculation.theSagAtGivenTCalc.TargetConvergence;
                    mySagCalculation.theInitialInstallCalc.TotalTension = mySagCalculation.theSagAtGivenTCalc.TotalTension;
                    mySagCalculation.theInitialInstallCalc.valBfLoading.eam = 0.0;
                    mySagCalculation.theInitialInstallCalc.valBfLoading.eap = 0.0;
                    mySagCalculation.theInitialInstallCalc.valBfLoading.ebm = 0.0;
                    mySagCalculation.theInitialInstallCalc.valBfLoading.ebp = 0.0;
                    mySagCalculation.theInitialInstallCalc.valAftLoading.eam = mySagCalculation.theSagAtGivenTCalc.valAftLoading.eam;
                    mySagCalculation.theInitialInstallCalc.valAftLoading.eap = mySagCalculation.theSagAtGivenTCalc.valAftLoading.eap;
                    mySagCalculation.theInitialInstallCalc.valAftLoading.ebm = mySagCalculation.theSagAtGivenTCalc.valAftLoading.ebm;
                    mySagCalculation.theInitialInstallCalc.valAftLoading.ebp = mySagCalculation.theSagAtGivenTCalc.valAftLoading.ebp;

                    if (mySagCalculation.theConductor.Sinclination > 0)
                    {
                        mySagCalculation.theInitialInstallCalc.XL = mySagCalculation.theSagAtGivenTCalc.XL;
                        mySagCalculation.theInitialInstallCalc.XR = mySagCalculation.theSagAtGivenTCalc.XR;
                        mySagCalculation.theInitialInstallCalc.DL = mySagCalculation.theSagAtGivenTCalc.DL;
                        mySagCalculation.theInitialInstallCalc.DR = mySagCalculation.theSagAtGivenTCalc.DR;
                        mySagCalculation.theInitialInstallCalc.TL = mySagCalculation.theSagAtGivenTCalc.TL;
                        mySagCalculation.theInitialInstallCalc.TR = mySagCalculation.theSagAtGivenTCalc.TR;
                        
                    }

                }

                // Records the effective weight of the final installation result before copying the
                // rest.
                myModel.Conductor.OneCaseOfInstallation.InitialInstallation.effectiveWeight.Value = mySagCalculation.theInitialInstallCalc.effectiveWeightForCalc;
                this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.InitialInstallation, mySagCalculation.theInitialInstallCalc, true);
                
                // The after-load table follows the initial installation directly, with no
                // stringing chart before it.
                this.performAfterLoadCalc(myModel.Conductor.OneCaseOfInstallation.AfterLoadCalc, mySagCalculation.theInitialInstallCalc.valAftLoading);

                this.performKneePointAftInstallConditionCalc(); // after after load calc - but if load calc did not resolve not a lot of light wind with less sag -- tension we are assuming can be used with it

                this.performWindIceCalc(IceTC);

                if (myModel.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc != null && myModel.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc.AfterLoadCalcInput.Iteration > 0)
                {
                    this.performAfterLoadCalc(myModel.Conductor.OneCaseOfInstallation.AfterWindIceLoadCalc, mySagCalculation.theWindandIceLoadSagCalc.valAftLoading);
                }
                this.performTempAtMaxSagCalc();

                if (myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps != null && myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps.Iteration > 0)
                {
                    mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                    mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc = mySagCalculation.theConductor.wUnitWeight;
                    mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps.TC;
                    mySagCalculation.theSagAtGivenTCalc.H = mySagCalculation.theInitialInstallCalc.H;
                    mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps.Iteration;
                    mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                    mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                    myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps.effectiveWeight.Value = mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc;
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.SagAtPeakOperatingAmps, mySagCalculation.theSagAtGivenTCalc, false);
                }

                if (myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature != null && myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature.Iteration > 0)
                {
                    // This path reads the rated temperature from a column named "Rated Op Temp
                    // (C)", lowered by one degree.
                    mySagCalculation.theSagAtGivenTCalc.TC = Convert.ToDouble(dr["Rated Op Temp (C)"]) - 1.0; //mvp
                    myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature.TC = mySagCalculation.theSagAtGivenTCalc.TC;
                    mySagCalculation.theSagAtGivenTCalc.H = mySagCalculation.theInitialInstallCalc.H;
                    mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature.Iteration;
                    mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                    mySagCalculation.theSagAtGivenTCalc.er = mySagCalculation.theInitialInstallCalc.er;
                    mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                    myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature.effectiveWeight.Value = mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc;
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.SagAtRatedOperatingTemperature, mySagCalculation.theSagAtGivenTCalc, false);
                }


                if (myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature != null && myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature.Iteration > 0)
                {
                    mySagCalculation.theSagAtGivenTCalc.TC = myModel.Conductor.ConductorProperty.MaxOperTempr;
                    myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature.TC = mySagCalculation.theSagAtGivenTCalc.TC;
                    mySagCalculation.theSagAtGivenTCalc.H = mySagCalculation.theInitialInstallCalc.H;
                    mySagCalculation.theSagAtGivenTCalc.MaxIteration = myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature.Iteration;
                    mySagCalculation.theSagAtGivenTCalc.InitBeforeLoadCondition(mySagCalculation.theInitialInstallCalc.valAftLoading);
                    mySagCalculation.theSagAtGivenTCalc.DoCalcSagAtGivenT();
                    myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature.effectiveWeight.Value = mySagCalculation.theSagAtGivenTCalc.effectiveWeightForCalc;
                    this.copycalcToModel(myModel.Conductor.OneCaseOfInstallation.SagAtMaxOperatingTemperature, mySagCalculation.theSagAtGivenTCalc, false);
                }

                // Creep runs after the operating-temperature cases, as in performCalc.
                this.performCreep();

                // Flushes and closes the log before the model is returned.
                LoggerWriter.Flush();
                LoggerWriter.Close();

                return myModel;
            }
        }
    }
}
