/*
 * Reads a named public field, property or method result from an object through reflection. Get<T>
 * converts that result to a value type.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace Evdavik.BaseData
{
	public class ObjectExplorer
	{
		private object m_object;
		
		public ObjectExplorer(object obj)
		{
			m_object = obj;
		}
		
		public T Get<T>(string name) where T : struct
		{
			// A result already of type T is returned as it is. Otherwise a TypeConverter is tried,
			// so the string "42" becomes the int 42. Anything else, null included, gives new T().
			object o = PathResolve(m_object, new List<string>{name});
			System.ComponentModel.TypeConverter tc = System.ComponentModel.TypeDescriptor.GetConverter(typeof(T));
			if (o is T)
				return (T)o;
			if (o!=null) {
				if (tc.CanConvertFrom(o.GetType()))
					return (T)tc.ConvertFrom(o);
			}
			
			return new T();
		}
		
		/// <summary>
		/// Takes the first public instance member named args[0]. Indexers and one-parameter methods
		/// also use args[1]. Used names are removed from args so the caller can carry on with the
		/// rest; an unsupported member, such as a method with two parameters, gives null.
		/// </summary>
		public static object PathResolve(object r, IList<string> args, BindingFlags Flags = BindingFlags.Public | BindingFlags.Instance)
		{

			// first try fields or properties
			MemberInfo[] mia = r.GetType().GetMember(args[0],Flags);
			if (mia.Length>0) {
				MemberInfo mi = mia[0];
				object o;
				switch(mi.MemberType)
				{
					case MemberTypes.Field:		//member is a field
							args.RemoveAt(0);
							return (mi as System.Reflection.FieldInfo).GetValue(r);

					case MemberTypes.Property : 
						if ((mi as PropertyInfo).GetIndexParameters().Length==0)
						{

							args.RemoveAt(0);
							return (mi as PropertyInfo).GetValue(r,null);
						} else if ((args.Count>1) && ((mi as PropertyInfo).GetIndexParameters().Length==1))
						{
							o = Extension.ItemParameterResolve(r, mi as PropertyInfo, args[1]);
							args.RemoveAt(0);
							args.RemoveAt(0);
							return o;
						}
						break;
				
					case MemberTypes.Method : 
						if ((mi as MethodInfo).GetParameters().Length == 0)
						{
							args.RemoveAt(0);
							return (mi as MethodInfo).Invoke(r, null);
						} else if ((args.Count>1) && ((mi as MethodInfo).GetParameters().Length == 1))
						{
							o = Extension.ItemParameterResolve(r, mi as MethodInfo, args[1]);
							args.RemoveAt(0);
							args.RemoveAt(0);
							return o;
						}
						break;
				}
			}
			
			return null;
		}
	}
}
