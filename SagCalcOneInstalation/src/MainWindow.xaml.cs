/*
 * Holds the controller and calculation objects that the pages pass to each other, created fresh
 * for each helper, plus a generic deep-copy routine.
 */
using System.Windows;
using System.Windows.Controls;


namespace SagCalcOneInstalation
{
    public class SagCalcHelper
    {   
       
        //our objects
        public JalriMex.ACCCSagCalcController  controller;
        public JalriMex.ACCCSagCalc            CalcParamsOrig;  // not virtual

        /// <summary>
        /// Serializes obj into memory with BinaryFormatter, rewinds the stream and deserializes it,
        /// which yields a separate object graph; every type in the graph must be serializable.
        /// </summary>
        public static T DeepClone<T>(T obj)
        {
            using (var ms = new System.IO.MemoryStream())
            {
                var formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                formatter.Serialize(ms, obj);
                ms.Position = 0;

                return (T)formatter.Deserialize(ms);
            }
        }

        public string condctrName = "";

        public SagCalcHelper()
        {        
            //instantiate objects

            controller = new JalriMex.ACCCSagCalcController();
            CalcParamsOrig    = new JalriMex.ACCCSagCalc();        
        }
    }
}
