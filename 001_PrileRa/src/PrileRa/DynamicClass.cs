/*
 * Builds objects and reads or writes their properties by name through reflection, so a type or
 * member can be chosen from a string at run time. Both creation methods resolve the name with
 * Type.GetType and return null when it is not found or not assignable to T.
 */
using System;
using Newtonsoft.Json.Linq;
using PrileRa;
using System.Numerics;
using System.Reflection;
using System.Security.Principal;

namespace PrileRa
{
    public class DynamicClass
    {
        public static T? CreateInstance<T>(string className) where T : class
        {
            Type type = Type.GetType(className);
            if (type != null && typeof(T).IsAssignableFrom(type))
            {
                return Activator.CreateInstance(type) as T;
            }
            return default;
        }
        public static T? CreateInstance<T>(string className, mssqlConn mssqlConn) where T : class
        {
            Type type = Type.GetType(className);
            if (type != null && typeof(T).IsAssignableFrom(type))
            {
                // Activator looks for a constructor that takes one mssqlConn argument, so the
                // named type must declare one.
                return Activator.CreateInstance(type, new object[] { mssqlConn }) as T;
            }
            return default;
        }
        public static void SetProperty(object obj, string propertyName, object value)
        {
            Type type = obj.GetType();
            PropertyInfo propertyInfo = type.GetProperty(propertyName);

            if (propertyInfo != null && propertyInfo.CanWrite)
            {
                propertyInfo.SetValue(obj, value);
            }
            else
            {
                // A missing or read-only property is only reported on the console; nothing is
                // thrown and the object is left unchanged.
                Console.WriteLine($"Property '{propertyName}' not found or is read-only.");
            }
        }
        public static object? GetProperty(object obj, string propertyName)
        {
            Type type = obj.GetType();
            PropertyInfo propertyInfo = type.GetProperty(propertyName);

            // A null result cannot tell a missing property apart from one whose value is null.
            if (propertyInfo != null)
            {
                return propertyInfo.GetValue(obj);
            }
            return null;
        }
    }
}
