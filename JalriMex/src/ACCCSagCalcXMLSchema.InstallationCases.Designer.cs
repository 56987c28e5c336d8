namespace JalriMex {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public partial class AfterLoadCalculationType {
        
        private AfterLoadCalculationTypeAfterLoadCalcInput afterLoadCalcInputField;
        
        private AllCalculationType[] afterLoadCalcOutputField;
        
        private short mItemsCnt;
        
        private AllCalculationType mFinalCalc;

        /// <remarks/>
        public AfterLoadCalculationTypeAfterLoadCalcInput AfterLoadCalcInput {
            get {
                return this.afterLoadCalcInputField;
            }
            set {
                this.afterLoadCalcInputField = value;
            }
        }
        
        public short ItemsCnt {
            get {
                return mItemsCnt;
            }
            set {
                mItemsCnt = value;
            }
        }
        
        public AllCalculationType FinalCalc {
            get {
                return mFinalCalc;
            }
            set {
                mFinalCalc = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("AfterLoadCalcOutput")]
        public AllCalculationType[] AfterLoadCalcOutput {
            get {
                return this.afterLoadCalcOutputField;
            }
            set {
                this.afterLoadCalcOutputField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public partial class AfterLoadCalculationTypeAfterLoadCalcInput {
        private decimal startTemperatureField;
        
        private decimal endTemperatureField;
        
        private decimal temperatuteStepField;
        
        private int iterationField;

        private decimal[] TempListfield;


        public decimal[] TempList {
            get {
                return TempListfield;
            }
            set {
                TempListfield = value;
            }
        }


        /// <remarks/>
        public decimal StartTemperature {
            get {
                return this.startTemperatureField;
            }
            set {
                this.startTemperatureField = value;
            }
        }
        
        /// <remarks/>
        public decimal EndTemperature {
            get {
                return this.endTemperatureField;
            }
            set {
                this.endTemperatureField = value;
            }
        }
        
        /// <remarks/>
        public decimal TemperatuteStep {
            get {
                return this.temperatuteStepField;
            }
            set {
                this.temperatuteStepField = value;
            }
        }
        
        /// <remarks/>
        public int Iteration {
            get {
                return this.iterationField;
            }
            set {
                this.iterationField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public partial class ACCCSagCalcConductor {
        
        private string nameField;
        
        private string discriptionField;
        
        private double tR_RefTField;
        
        private ACCCSagCalcConductorOneCaseOfInstallation oneCaseOfInstallationField;
        
        private ConductorProperty conductorPropertyField;

        public ACCCSagCalcConductor() {
            this.tR_RefTField = 0D;
        }
        
        /// <remarks/>
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        public string Discription {
            get {
                return this.discriptionField;
            }
            set {
                this.discriptionField = value;
            }
        }

        public double TR_RefT {
            get {
                return this.tR_RefTField;
            }
            set {
                this.tR_RefTField = value;
            }
        }

        public ACCCSagCalcConductorOneCaseOfInstallation OneCaseOfInstallation {
            get {
                return this.oneCaseOfInstallationField;
            }
            set {
                this.oneCaseOfInstallationField = value;
            }
        }
        
        /// <remarks/>
        public ConductorProperty ConductorProperty {
            get {
                return this.conductorPropertyField;
            }
            set {
                this.conductorPropertyField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public partial class ACCCSagCalcConductorOneCaseOfInstallation {
        
        private AllCalculationType initialInstallationField;
        
        private AllCalculationType kneePointAfterInitialInstallationField;
        
        private ACCCSagCalcConductorOneCaseOfInstallationWindIceAndColdTSag windIceAndColdTSagField;
        
        private AllCalculationType temperatureAtMaxSagCalculationField;
        
        private AllCalculationType sagAtPeakOperatingAmpsField;
        
        private AllCalculationType sagAtRatedOperatingTemperatureField;
        
        private AllCalculationType sagAtMaxOperatingTemperatureField;
        
        private ACCCSagCalcConductorOneCaseOfInstallationAfterLoadCalc afterLoadCalcField;
        
        private ACCCSagCalcConductorOneCaseOfInstallationAfterWindIceLoadCalc afterWindIceLoadCalcField;
        
        private ACCCSagCalcConductorOneCaseOfInstallationYearCreepCalc yearCreepCalcField;
        
        private ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalc stringingChartCalcField;
        
        private ACCCSagCalcConductorOneCaseOfInstallationAutoSaggingCriteria autoSaggingCriteriaField;
        
        private double maxEsField;
        
        private double maxHField;
        
        private double maxSagField;

        /// <remarks/>
        public AllCalculationType InitialInstallation {
            get {
                return this.initialInstallationField;
            }
            set {
                this.initialInstallationField = value;
            }
        }
        
        /// <remarks/>
        public AllCalculationType KneePointAfterInitialInstallation {
            get {
                return this.kneePointAfterInitialInstallationField;
            }
            set {
                this.kneePointAfterInitialInstallationField = value;
            }
        }
        
        /// <remarks/>
        public ACCCSagCalcConductorOneCaseOfInstallationWindIceAndColdTSag WindIceAndColdTSag {
            get {
                return this.windIceAndColdTSagField;
            }
            set {
                this.windIceAndColdTSagField = value;
            }
        }
        
        /// <remarks/>
        public AllCalculationType TemperatureAtMaxSagCalculation {
            get {
                return this.temperatureAtMaxSagCalculationField;
            }
            set {
                this.temperatureAtMaxSagCalculationField = value;
            }
        }
        
        /// <remarks/>
        public AllCalculationType SagAtPeakOperatingAmps {
            get {
                return this.sagAtPeakOperatingAmpsField;
            }
            set {
                this.sagAtPeakOperatingAmpsField = value;
            }
        }
        
        /// <remarks/>
        public AllCalculationType SagAtRatedOperatingTemperature {
            get {
                return this.sagAtRatedOperatingTemperatureField;
            }
            set {
                this.sagAtRatedOperatingTemperatureField = value;
            }
        }
        
        /// <remarks/>
        public AllCalculationType SagAtMaxOperatingTemperature {
            get {
                return this.sagAtMaxOperatingTemperatureField;
            }
            set {
                this.sagAtMaxOperatingTemperatureField = value;
            }
        }
        
        /// <remarks/>
        public ACCCSagCalcConductorOneCaseOfInstallationAfterLoadCalc AfterLoadCalc {
            get {
                return this.afterLoadCalcField;
            }
            set {
                this.afterLoadCalcField = value;
            }
        }
        
        /// <remarks/>
        public ACCCSagCalcConductorOneCaseOfInstallationAfterWindIceLoadCalc AfterWindIceLoadCalc {
            get {
                return this.afterWindIceLoadCalcField;
            }
            set {
                this.afterWindIceLoadCalcField = value;
            }
        }
        
        /// <remarks/>
        public ACCCSagCalcConductorOneCaseOfInstallationYearCreepCalc YearCreepCalc {
            get {
                return this.yearCreepCalcField;
            }
            set {
                this.yearCreepCalcField = value;
            }
        }
        
        /// <remarks/>
        public ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalc StringingChartCalc {
            get {
                return this.stringingChartCalcField;
            }
            set {
                this.stringingChartCalcField = value;
            }
        }
        
        /// <remarks/>
        public ACCCSagCalcConductorOneCaseOfInstallationAutoSaggingCriteria AutoSaggingCriteria {
            get {
                return this.autoSaggingCriteriaField;
            }
            set {
                this.autoSaggingCriteriaField = value;
            }
        }
        
        /// <remarks/>
        public double MaxEs {
            get {
                return this.maxEsField;
            }
            set {
                this.maxEsField = value;
            }
        }
        
        /// <remarks/>
        public double MaxH {
            get {
                return this.maxHField;
            }
            set {
                this.maxHField = value;
            }
        }
        
        /// <remarks/>
        public double MaxSag {
            get {
                return this.maxSagField;
            }
            set {
                this.maxSagField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public partial class ACCCSagCalcConductorOneCaseOfInstallationWindIceAndColdTSag : AllCalculationType {
        
        private double iceTinField;
        
        private double wiField;
        
        private double vwmphField;
        
        private double wwField;
        
        private double wwiField;
        
        private double dIcedensityField;
        
        private double knescField;
        
        private AllCalculationType kneeePointAfterWindIceLoadField;

        public ACCCSagCalcConductorOneCaseOfInstallationWindIceAndColdTSag() {
            this.iceTinField = 0D;
            this.wiField = 0D;
            this.vwmphField = 0D;
            this.wwField = 0D;
            this.wwiField = 0D;
            this.dIcedensityField = 0D;
            this.knescField = 0D;
        }
        
        /// <remarks/>
        public double iceTin {
            get {
                return this.iceTinField;
            }
            set {
                this.iceTinField = value;
            }
        }
        
        /// <remarks/>
        public double wi {
            get {
                return this.wiField;
            }
            set {
                this.wiField = value;
            }
        }
        
        /// <remarks/>
        public double Vwmph {
            get {
                return this.vwmphField;
            }
            set {
                this.vwmphField = value;
            }
        }
        
        /// <remarks/>
        public double Ww {
            get {
                return this.wwField;
            }
            set {
                this.wwField = value;
            }
        }
        
        /// <remarks/>
        public double Wwi {
            get {
                return this.wwiField;
            }
            set {
                this.wwiField = value;
            }
        }

        /// <remarks/>
        public double dIcedensity {
            get {
                return this.dIcedensityField;
            }
            set {
                this.dIcedensityField = value;
            }
        }
        
        /// <remarks/>
        public double Knesc {
            get {
                return this.knescField;
            }
            set {
                this.knescField = value;
            }
        }
        
        /// <remarks/>
        public AllCalculationType KneeePointAfterWindIceLoad {
            get {
                return this.kneeePointAfterWindIceLoadField;
            }
            set {
                this.kneeePointAfterWindIceLoadField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public partial class ACCCSagCalcConductorOneCaseOfInstallationYearCreepCalc {
        
        private decimal creepTemperatureField;
        
        private double creepAField;
        
        private double creepbField;
        
        private int iterationField;
        
        private LoadingValue afterTenYearCreepField;
        
        private CreepYearType fiveYrCreepField;
        
        private CreepYearType tenYrCreepField;
        
        private CreepYearType fiftenYrCreepField;
        
        private CreepYearType twentyYrCreepField;
        
        private CreepYearType twentyFiveYrCreepField;
        
        private CreepYearType thirtyYrCreepField;

        /// <remarks/>
        public decimal CreepTemperature {
            get {
                return this.creepTemperatureField;
            }
            set {
                this.creepTemperatureField = value;
            }
        }
        
        /// <remarks/>
        public double CreepA {
            get {
                return this.creepAField;
            }
            set {
                this.creepAField = value;
            }
        }
        
        /// <remarks/>
        public double Creepb {
            get {
                return this.creepbField;
            }
            set {
                this.creepbField = value;
            }
        }
        
        /// <remarks/>
        public int Iteration {
            get {
                return this.iterationField;
            }
            set {
                this.iterationField = value;
            }
        }
        
        /// <remarks/>
        public LoadingValue AfterTenYearCreep {
            get {
                return this.afterTenYearCreepField;
            }
            set {
                this.afterTenYearCreepField = value;
            }
        }
        
        /// <remarks/>
        public CreepYearType FiveYrCreep {
            get {
                return this.fiveYrCreepField;
            }
            set {
                this.fiveYrCreepField = value;
            }
        }
        
        /// <remarks/>
        public CreepYearType TenYrCreep {
            get {
                return this.tenYrCreepField;
            }
            set {
                this.tenYrCreepField = value;
            }
        }
        
        /// <remarks/>
        public CreepYearType FiftenYrCreep {
            get {
                return this.fiftenYrCreepField;
            }
            set {
                this.fiftenYrCreepField = value;
            }
        }
        
        /// <remarks/>
        public CreepYearType TwentyYrCreep {
            get {
                return this.twentyYrCreepField;
            }
            set {
                this.twentyYrCreepField = value;
            }
        }
        
        /// <remarks/>
        public CreepYearType TwentyFiveYrCreep {
            get {
                return this.twentyFiveYrCreepField;
            }
            set {
                this.twentyFiveYrCreepField = value;
            }
        }
        
        /// <remarks/>
        public CreepYearType ThirtyYrCreep {
            get {
                return this.thirtyYrCreepField;
            }
            set {
                this.thirtyYrCreepField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public partial class ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalcStringingChartInput {
        
        private decimal startTemperatureField;
        
        private decimal endTemperatureField;
        
        private decimal temperatuteStepField;
        
        private int iterationField;
        
        private decimal[] TempListfield;

        public double OrigWeight;

        public decimal[] TempList {
            get {
                return TempListfield;
            }
            set {
                TempListfield = value;
            }
        }

        /// <remarks/>
        public decimal StartTemperature {
            get {
                return this.startTemperatureField;
            }
            set {
                this.startTemperatureField = value;
            }
        }
        
        /// <remarks/>
        public decimal EndTemperature {
            get {
                return this.endTemperatureField;
            }
            set {
                this.endTemperatureField = value;
            }
        }
        
        /// <remarks/>
        public decimal TemperatuteStep {
            get {
                return this.temperatuteStepField;
            }
            set {
                this.temperatuteStepField = value;
            }
        }
        
        /// <remarks/>
        public int Iteration {
            get {
                return this.iterationField;
            }
            set {
                this.iterationField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public partial class ACCCSagCalcConductorOneCaseOfInstallationAutoSaggingCriteria {

        private SingleAutoSaggingCriteriaType lowTemperatureField;

        private SingleAutoSaggingCriteriaType highTemperatureField;

        private SingleAutoSaggingCriteriaType iceLoadField;

        private SingleAutoSaggingCriteriaType gustLoadField;

        private SingleAutoSaggingCriteriaType installationField;

        private string useAutoSaggingField;

        /// <remarks/>
        public SingleAutoSaggingCriteriaType LowTemperature {
            get {
                return this.lowTemperatureField;
            }
            set {
                this.lowTemperatureField = value;
            }
        }

        /// <remarks/>
        public SingleAutoSaggingCriteriaType HighTemperature {
            get {
                return this.highTemperatureField;
            }
            set {
                this.highTemperatureField = value;
            }
        }

        /// <remarks/>
        public SingleAutoSaggingCriteriaType IceLoad {
            get {
                return this.iceLoadField;
            }
            set {
                this.iceLoadField = value;
            }
        }

        /// <remarks/>
        public SingleAutoSaggingCriteriaType GustLoad {
            get {
                return this.gustLoadField;
            }
            set {
                this.gustLoadField = value;
            }
        }

        /// <remarks/>
        public SingleAutoSaggingCriteriaType Installation {
            get {
                return this.installationField;
            }
            set {
                this.installationField = value;
            }
        }

        /// <remarks/>
        public string UseAutoSagging {
            get {
                return this.useAutoSaggingField;
            }
            set {
                this.useAutoSaggingField = value;
            }
        }
    }
}
