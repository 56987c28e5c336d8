/*
 * Declares unit enums and XML-serializable result types for the sag calculation schema, all in one
 * XML namespace so they serialize alongside their base types. Most classes add no members and only
 * give an inherited shape its own anonymous element type.
 */
using System;
using System.Xml.Serialization;

namespace JalriMex
{
    // Model classes of the ACCCSagCalc schema that the controller fills and the xsd output lacks.

    public enum TensionTypeUnits { lbs }

    /// <summary>
    /// Each units enum has a single member, so the serialized value can only be that name.
    /// </summary>
    public enum SagTypeUnits { ft }

    public enum UnitWeightTypeUnits { lbsft }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public class ACCCSagCalcConductorOneCaseOfInstallationAfterLoadCalc : AfterLoadCalculationType { }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public class ACCCSagCalcConductorOneCaseOfInstallationAfterWindIceLoadCalc : AfterLoadCalculationType { }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public class ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalc
    {
        public ACCCSagCalcConductorOneCaseOfInstallationStringingChartCalcStringingChartInput StringingChartInput { get; set; }

        /// <summary>
        /// Each array item becomes its own repeated StringingChartOutout element with no wrapping
        /// array element, and a null array writes nothing.
        /// </summary>
        [XmlElement("StringingChartOutout")]
        public AllCalculationType[] StringingChartOutout { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public class CreepYearTypeCreepYearCalcOutput : AllCalculationType { }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://tempuri.org/ACCCSagCalcXMLSchema.xsd")]
    public class CreepYearTypeCreepYearCalcOutputAfterExtrmLoad : AllCalculationType { }
}
