/*
 * Turns any object into a list of name, value and field-type entries by reflecting over the public
 * properties of its runtime type. DefaultCrudConsoft uses these entries to build the field list
 * for book inserts and updates. A property's value is copied as it is, including null, and each
 * entry starts with FieldType.Text.
 */
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces;
using SATProcessCore.Infraestructure.Database.ConsoftDB.ValueObjects;
using System;
using System.Collections.Generic;
using System.Reflection;

namespace SATProcessCore.Infraestructure.Database.ConsoftDB.Helpers
{
    public class Helpers
    {
        /// <summary>
        /// Uses MyObject.GetType() rather than T, so the properties of a derived type are included
        /// even when T is a base type. A null MyObject fails at that call.
        /// </summary>
        public static List<IPropertiesKeyValue> GetProperties<T>(T MyObject)
        {
            try
            {
                List<IPropertiesKeyValue> columns = new List<IPropertiesKeyValue>();
                Type myType = MyObject.GetType();
                IList<PropertyInfo> props = new List<PropertyInfo>(myType.GetProperties());

                foreach (PropertyInfo prop in props)
                {
                    string nameObject = prop.Name;
                    object? valObject = prop.GetValue(MyObject);
                    Type theType = prop.PropertyType;

                    FieldType type = FieldType.Text;
                    if (theType.ToString() == "double" || theType.ToString() == "int")
                    {
                        type = FieldType.Currency;
                    }
                    if (theType.ToString() == "date")
                    {
                        type = FieldType.Date;
                    }
                    if (theType.ToString() == "bool")
                    {
                        type = FieldType.Bool;
                    }

                    IPropertiesKeyValue property = new PropertiesKeyValue(nameObject, valObject, type);
                    columns.Add(property);
                }
                return columns;
            }
            catch (Exception e)
            {
                throw e;
            }
        }
    }
}
