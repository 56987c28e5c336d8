using System;
using System.Data;
using System.IO;
using System.Linq;
using JalriMex;
using Xunit;

public class JalriMexTests
{
    const string Drake = "DRAKE 795 26/7 ACSR";
    const double Area = 0.7264, AreaAl = 0.6244, AreaSt = 0.1020, Rts = 31500, W = 1.094, Span = 600, TRef = 21.1;
    static readonly double[] Al = { -800, 46000, -16000, -8000, 6000 }, St = { -70, 38000, 3000, -4000, 1000 };

    // One conductor row with the columns ACCCSagCalcController reads. The calc takes strain in %
    // and stress in psi on the total area, so the moduli (aluminium 8.0e6 psi, steel 27.5e6 psi)
    // go in as psi per % strain on the total area. The polynomials are this test's own fit.
    static DataTable DrakeTable()
    {
        var t = new DataTable("Conductors");
        t.Columns.Add("ConcantenatedConductorName", typeof(string));
        var v = new (string, double)[] {
            ("TotalArea_in2", Area), ("AreaAL_in2", AreaAl), ("AreaCore_in2", AreaSt), ("NominalOd_in", 1.108),
            ("TotalRTS_lbf", Rts), ("TotalNominalWeight_lbpkft", W * 1000), ("MaxOpTemp_C", 100), ("WireFileRefTemp_C", TRef),
            ("C0_PSI", -1500), ("C1_PSI", 30000), ("C2_PSI", -5000), ("C3_PSI", -3000), ("C4_PSI", 1000),
            ("FinalElasticityAL_psiNet", 8.0e6 * AreaAl / Area / 100), ("FinalElasticityCore_psiNet", 27.5e6 * AreaSt / Area / 100),
            ("ThermalExpansionAL_F", 1.28e-5), ("ThermalExpansionCore_F", 6.4e-6) };
        v = v.Concat(Al.Select((c, i) => ("A" + i + "_PSI", c))).Concat(St.Select((c, i) => ("B" + i + "_PSI", c)))
             .Concat(St.Select((c, i) => ("D" + i + "_PSI", c))).ToArray(); // the steel core does not creep
        foreach (var c in v) t.Columns.Add(c.Item1, typeof(double));
        t.Rows.Add(new object[] { Drake }.Concat(v.Select(c => (object)c.Item2)).ToArray());
        return t;
    }

    static SingleAutoSaggingCriteriaType Case(string name, double rts, double tC, double windMph, double iceIn, double k) =>
        new SingleAutoSaggingCriteriaType { PcntRTS = rts, theWeatherCase = new SingleWeatherCaseType {
            Description = name, WireTempT = tC, WindVelocity = windMph, WireIceThickness = iceIn, WireIceDensity = 57, NescConstant = k } };

    // Built as StressStrain's SetupHelperVariables does, without auto-sagging and the after-load/creep tables.
    static ACCCSagCalc DrakeModel(string outDir) =>
        new ACCCSagCalc {
            OutputDirectory = outDir,
            InstallCondition = new ACCCSagCalcInstallCondition { Sspan = Span, Sincline = 0 },
            Conductor = new ACCCSagCalcConductor { Name = Drake, OneCaseOfInstallation = new ACCCSagCalcConductorOneCaseOfInstallation {
                InitialInstallation = new AllCalculationType(),
                AutoSaggingCriteria = new ACCCSagCalcConductorOneCaseOfInstallationAutoSaggingCriteria {
                    UseAutoSagging = "No",
                    Installation = Case("Installation", 0.20, 15, 0, 0, 0),
                    LowTemperature = Case("Low temperature", 0.25, -20, 0, 0, 0),
                    HighTemperature = Case("High temperature", 0.15, 50, 0, 0, 0),
                    IceLoad = Case("Wind and ice", 0.50, -20, 40, 0.5, 0.31),
                    GustLoad = Case("Gust", 0.50, 15, 90, 0, 0) },
                StringingChartCalc = new ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalc {
                    StringingChartInput = new ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalcStringingChartInput {
                        StartTemperature = -10, EndTemperature = 50, TemperatuteStep = 10, Iteration = 20 } } } } };

    [Fact]
    public void PerformCalcGivesSagTensionForDrakeOn600ftSpan()
    {
        string outDir = Path.Combine(Path.GetTempPath(), "jalrimex-" + Guid.NewGuid());
        var model = DrakeModel(outDir);
        var controller = new ACCCSagCalcController { ConductorTable = DrakeTable() };
        try
        {
            var one = controller.performCalc(model).Conductor.OneCaseOfInstallation;

            // Installation: 20 % RTS total tension, H just below it, parabolic sag w·S²/(8H).
            var init = one.InitialInstallation;
            Assert.InRange(init.TlTsn.Value, 0.999 * 0.20 * Rts, 1.001 * 0.20 * Rts);
            Assert.InRange(init.H.Value, 0.99 * 0.20 * Rts, init.TlTsn.Value);
            Assert.InRange(init.SagFt.Value / (W * Span * Span / (8 * init.H.Value)), 0.98, 1.02);

            // Stringing chart: one row per temperature (-10..50 by 10), then the five weather cases.
            var chart = one.StringingChartCalc.StringingChartOutout;
            double[] temps = { -10, 0, 10, 20, 30, 40, 50 };
            Assert.Equal(temps.Length + 5, chart.Length);
            var rows = chart.Take(temps.Length).ToArray();
            Assert.Equal(temps, rows.Select(r => r.TC));
            Assert.All(chart, r => Assert.True(r.H.Value > 0 && r.SagFt.Value > 0, "a chart case did not converge"));
            // The installation temperature (15 °C) lies between the 10 and 20 °C rows.
            Assert.InRange(init.H.Value, rows[3].H.Value, rows[2].H.Value);
            // Each row is in equilibrium: the catenary's strain eS, less the installed offset eR and
            // each strand's thermal strain (CTE per °F · 1.8, in %), puts loads on the initial
            // aluminium and steel curves that add up to H. Warmer rows sag more at lower tension.
            for (int i = 0; i < rows.Length; i++)
            {
                var r = rows[i];
                double eS = 100 * (2 * r.H.Value / W * Math.Sinh(W * Span / (2 * r.H.Value)) / Span - 1);
                double ea = eS - r.eR - 1.28e-5 * 180 * (r.TC - TRef), eb = eS - r.eR - 6.4e-6 * 180 * (r.TC - TRef);
                double load = Area * Enumerable.Range(0, 5).Sum(k => Al[k] * Math.Pow(ea, k) + St[k] * Math.Pow(eb, k));
                Assert.InRange(load / r.H.Value, 0.999, 1.001);
                Assert.InRange(r.SagFt.Value / (W * Span * Span / (8 * r.H.Value)), 0.98, 1.02);
                if (i > 0) Assert.True(r.SagFt.Value > rows[i - 1].SagFt.Value && r.H.Value < rows[i - 1].H.Value, $"at {r.TC} °C");
            }

            // Wind-and-ice row: load sqrt((w + wi)² + ww²) + k at -20 °C, more sag than bare at -20 °C.
            var ice = chart[temps.Length];
            double wi = 57 * Math.PI * 0.5 * (1.108 + 0.5) / 144, ww = 0.00256 * 40 * 40 * (1.108 + 1.0) / 12;
            Assert.Equal(Math.Sqrt(Math.Pow(W + wi, 2) + ww * ww) + 0.31, ice.effectiveWeight.Value, 6);
            Assert.True(ice.SagFt.Value > chart[temps.Length + 2].SagFt.Value && ice.H.Value > chart[temps.Length + 2].H.Value);

            Assert.Single(Directory.GetFiles(outDir, "*.log"));
        }
        finally
        {
            if (Directory.Exists(outDir)) Directory.Delete(outDir, true);
        }
    }

    // A twinned (TW) pair: the controller doubles the table's area, strength and weight once and
    // scales the diameter by 1.64; saving the project as XML and opening it again keeps them.
    [Fact]
    public void TwinnedPairIsScaledOnceAndKeptThroughASavedProject()
    {
        string outDir = Path.Combine(Path.GetTempPath(), "jalrimex-" + Guid.NewGuid());
        var model = DrakeModel(outDir);
        model.Conductor.ConductorProperty = new ConductorProperty { IsTW = true };
        try
        {
            var res = new ACCCSagCalcController { ConductorTable = DrakeTable() }.performCalc(model);
            Func<ConductorProperty, double[]> values = c => new[] { c.RTSUltimateTension, c.wUnitWeight, c.AConductorArea, c.OutsieDiameter }.Select(v => Math.Round(v, 9)).ToArray();
            Assert.Equal(new[] { 2 * Rts, 2 * W, 2 * Area, 1.64 * 1.108 }.Select(v => Math.Round(v, 9)), values(res.Conductor.ConductorProperty));
            var xs = new System.Xml.Serialization.XmlSerializer(typeof(ACCCSagCalc));
            var sw = new StringWriter();
            xs.Serialize(sw, res);
            var back = (ACCCSagCalc)xs.Deserialize(new StringReader(sw.ToString()));
            Assert.Equal(values(res.Conductor.ConductorProperty), values(back.Conductor.ConductorProperty));
        }
        finally
        {
            if (Directory.Exists(outDir)) Directory.Delete(outDir, true);
        }
    }

    // Creep with no wind-and-ice case: no extreme load is on record, so the ten-year table after
    // the extreme load starts from the installed history, the same as the plain one.
    [Fact]
    public void CreepRunsWithoutTheWindIceCase()
    {
        string outDir = Path.Combine(Path.GetTempPath(), "jalrimex-" + Guid.NewGuid());
        var model = DrakeModel(outDir);
        model.Conductor.OneCaseOfInstallation.YearCreepCalc = new ACCCSagCalcConductorOneCaseOfInstallationYearCreepCalc {
            Iteration = 20, CreepA = 0.1, Creepb = 0.2, TenYrCreep = new CreepYearType(),
            ThirtyYrCreep = new CreepYearType { CreepYearCalcInput = new CreepYearTypeCreepYearCalcInput {
                StartTemperature = -10, EndTemperature = 50, TemperatuteStep = 10 } } };
        try
        {
            var ten = new ACCCSagCalcController { ConductorTable = DrakeTable() }.performCalc(model)
                .Conductor.OneCaseOfInstallation.YearCreepCalc.TenYrCreep;
            Assert.Equal(5, ten.CreepYearCalcOutput.Length);
            Assert.All(ten.CreepYearCalcOutput, r => Assert.True(r.H.Value > 0, "a creep case did not converge"));
            Assert.Equal(ten.CreepYearCalcOutput.Select(r => r.H.Value), ten.CreepYearCalcOutputAfterExtrmLoad.Select(r => r.H.Value));
        }
        finally
        {
            if (Directory.Exists(outDir)) Directory.Delete(outDir, true);
        }
    }
}
