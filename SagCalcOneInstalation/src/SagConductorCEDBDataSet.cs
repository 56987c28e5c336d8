/*
 * Builds a DataSet in code holding one table, whose columns come from three name lists: text
 * columns, then double columns, then text unit-name columns, with an auto-numbered key after them.
 * The constructor creates and registers the table, and the ConductorProperty property hands it out
 * for filling or binding.
 */
using System;
using System.Data;

namespace SagCalcOneInstalation
{
    /// <summary>
    /// The conductor database as a DataSet: the one table ConductorProperty with the columns the
    /// table adapter selects (names and types as in its commands).
    /// </summary>
    public class SagConductorCEDBDataSet : DataSet
    {
        public SagConductorCEDBDataSet()
        {
            DataSetName = "SagConductorCEDBDataSet";
            ConductorProperty = new ConductorPropertyDataTable();
            Tables.Add(ConductorProperty);
        }

        public ConductorPropertyDataTable ConductorProperty { get; }

        public class ConductorPropertyDataTable : DataTable
        {
            /// <summary>
            /// Column ordinals follow the order of these arrays: these text columns first, then
            /// every numeric name, then the unit names.
            /// </summary>
            static readonly string[] Texts = { "Conductor", "ConductorSize", "ConcantenatedConductorName" };
            static readonly string[] Numbers = {
                "AlXSection_Kcmil", "NominalOd_in", "TotalRTS_lbf", "Rac25_ohmpkft", "Rac75_ohmpkft", "TotalNominalWeight_lbpkft",
                "AreaAL_in2", "AreaCore_in2", "TotalArea_in2", "PctCoreAreaTotalArea", "PctALAreaTotalArea",
                "FinalElasticityCore_psiNet", "FinalElasticityAL_psiNet", "ThermalExpansionAL_F", "ThermalExpansionCore_F",
                "MaxOpTemp_C", "RatedOpTemp_C", "WireFileRefTemp_C",
                "A0_PSI", "A1_PSI", "A2_PSI", "A3_PSI", "A4_PSI", "B0_PSI", "B1_PSI", "B2_PSI", "B3_PSI", "B4_PSI",
                "C0_PSI", "C1_PSI", "C2_PSI", "C3_PSI", "C4_PSI", "D0_PSI", "D1_PSI", "D2_PSI", "D3_PSI", "D4_PSI",
                "CoefThermalResistance_alfa_20C", "RDC20C_ohmpkft", "RDC25C_ohmpkft", "RDC75C_ohmpkft",
                "AluminumHeatCapacityWatt_secpft_DegC", "CoreHeatCapacityWatt_secpft_DegC", "GMR_ft", "TELBEZOCoreSize" };
            static readonly string[] UnitNames = { "ConductorSizeUSunit", "ConductorSizeMetricUnit", "ConcantenatedConductorUSName", "ConcantenatedConductorMetricName" };

            public ConductorPropertyDataTable() : base("ConductorProperty")
            {
                foreach (string c in Texts) Columns.Add(c, typeof(string));
                foreach (string c in Numbers) Columns.Add(c, typeof(double));
                foreach (string c in UnitNames) Columns.Add(c, typeof(string));
                // RowId is added last, so it is the final column; with AutoIncrement each row
                // added without a value gets the next number, counting from the default seed 0 in
                // steps of 1.
                DataColumn rowId = Columns.Add("RowId", typeof(int));
                rowId.AutoIncrement = true;
                // As the primary key, RowId must be unique, so adding a row that repeats an
                // existing RowId throws.
                PrimaryKey = new[] { rowId };
            }
        }
    }
}
