// Stands in for the data service's controllers: one route of the route table (routes.txt) and the
// generic handler that hands the call on to its PosExtensions function, found by reflection.
// Query values bind to parameters by name (without regard to case), the JSON body to the complex
// parameter or, property by property, to the parameters of its name; the rest take their
// defaults; a name that the table renames is read under its new name. The result is written as
// JSON (Newtonsoft), as the client reads it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Http;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using SettingsHelpers;

namespace DataService
{
    public class FunctionRoute
    {
        const BindingFlags AnyMethod = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Static | BindingFlags.Instance;

        public string Verb { get; private set; }
        public string Route { get; private set; }
        public string Function { get; private set; }
        /// <summary>Query or body name → parameter name, where the client names a value otherwise.</summary>
        public Dictionary<string, string> QueryNames { get; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public MethodInfo[] Methods { get; private set; }

        /// <summary>The routes of the table; each function must be found in PosExtensions.</summary>
        public static IEnumerable<FunctionRoute> ReadTable(string path)
        {
            var types = typeof(PosExtensions.OrderEntry).Assembly.GetTypes();
            foreach (var line in File.ReadAllLines(path).Select(l => l.Trim()).Where(l => l != "" && !l.StartsWith("#")))
            {
                var words = line.Split(' ', StringSplitOptions.RemoveEmptyEntries);
                var route = new FunctionRoute { Verb = words[0].ToUpperInvariant(), Route = words[1], Function = words[2] };
                foreach (var pair in words.Skip(3).Select(w => w.Split('=')))
                    route.QueryNames[pair[0]] = pair[1];
                var dot = route.Function.LastIndexOf('.');
                var className = "." + route.Function.Substring(0, dot);
                var methodName = route.Function.Substring(dot + 1);
                route.Methods = types.Where(t => ("." + t.FullName.Replace('+', '.')).EndsWith(className, StringComparison.OrdinalIgnoreCase))
                    .SelectMany(t => t.GetMethods(AnyMethod))
                    .Where(m => m.Name.Equals(methodName, StringComparison.OrdinalIgnoreCase) && !m.IsGenericMethodDefinition)
                    .ToArray();
                if (route.Methods.Length == 0)
                    throw new InvalidOperationException("routes.txt: no PosExtensions function " + route.Function + " for " + route.Route);
                yield return route;
            }
        }

        public async Task Handle(HttpContext context)
        {
            JToken body = null;
            if (context.Request.ContentLength != 0 && !HttpMethods.IsGet(context.Request.Method))
            {
                using var reader = new StreamReader(context.Request.Body);
                var text = await reader.ReadToEndAsync();
                if (!string.IsNullOrWhiteSpace(text)) body = JToken.Parse(text);
            }
            if (body is JObject named)
                foreach (var property in named.Properties().Where(p => QueryNames.ContainsKey(p.Name)).ToList())
                    property.Replace(new JProperty(QueryNames[property.Name], property.Value));
            var query = context.Request.Query.ToDictionary(q => QueryNames.TryGetValue(q.Key, out var name) ? name : q.Key, q => q.Value.ToString(), StringComparer.OrdinalIgnoreCase);

            // The overload that takes most of what the client sent, then the one with fewest parameters.
            var method = Methods.OrderByDescending(m => m.GetParameters().Sum(p => query.ContainsKey(p.Name) ? 1 : BodyWeight(body, p)))
                .ThenBy(m => m.GetParameters().Length).First();
            try
            {
                var arguments = method.GetParameters().Select(p => Argument(p, query, body)).ToArray();
                var target = method.IsStatic ? null : Activator.CreateInstance(method.DeclaringType);
                var result = await Result(method, method.Invoke(target, arguments));
                await JsonReply.Write(context, result);
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex, Route);
                context.Response.StatusCode = StatusCodes.Status500InternalServerError;
            }
        }

        /// <summary>The value of a Task, awaited; a function that returns nothing reads as True.</summary>
        static async Task<object> Result(MethodInfo method, object returned)
        {
            if (returned is Task task)
            {
                await task;
                return method.ReturnType.IsGenericType ? method.ReturnType.GetProperty("Result").GetValue(task) : true;
            }
            return method.ReturnType == typeof(void) ? true : returned;
        }

        static object Argument(ParameterInfo parameter, Dictionary<string, string> query, JToken body)
        {
            if (query.TryGetValue(parameter.Name, out var text))
                return FromText(text, parameter.ParameterType);
            if (BodyValue(body, parameter) is JToken value)
                return value.ToObject(parameter.ParameterType, JsonSerializer.CreateDefault());
            if (parameter.HasDefaultValue && parameter.DefaultValue != null && parameter.DefaultValue != DBNull.Value)
                return parameter.DefaultValue;
            // A report's header that the client doesn't send is the store's own, from its settings.
            if (parameter.ParameterType == typeof(LormeTia.MiniReportHeaderText))
                return StoreHeader();
            return parameter.ParameterType.IsValueType ? Activator.CreateInstance(parameter.ParameterType) : null;
        }

        static LormeTia.MiniReportHeaderText StoreHeader()
        {
            string Setting(string key) => PosExtensions.Utilities.MiscUtilities.GetString(key, "").GetAwaiter().GetResult();
            return new LormeTia.MiniReportHeaderText
            {
                BusinessName = Setting("BusinessName"), BusinessAddress = Setting("BusinessAddress"), BusinessAddressLine2 = Setting("BusinessAddressLine2"),
                BusinessCity = Setting("BusinessCity"), BusinessRegion = Setting("BusinessRegion"), BusinessPostalCode = Setting("BusinessPostalCode"),
                BusinessTelephone = Setting("BusinessTelephone")
            };
        }

        /// <summary>
        /// The whole body for a complex parameter whose type has every property of the body, else
        /// the body's property of the parameter's name, else the whole body for a complex parameter
        /// of its kind (a list for an array, an object for an object).
        /// </summary>
        static JToken BodyValue(JToken body, ParameterInfo parameter)
        {
            if (body == null) return null;
            if (BodyWeight(body, parameter) > 1) return body;
            if (body is JObject obj && obj.GetValue(parameter.Name, StringComparison.OrdinalIgnoreCase) is JToken property)
                return property;
            var type = parameter.ParameterType;
            return !IsSimple(type) && (body is JArray) == typeof(IEnumerable).IsAssignableFrom(type) ? body : null;
        }

        /// <summary>How much of the body the parameter takes: all of its properties, one, or none.</summary>
        static int BodyWeight(JToken body, ParameterInfo parameter)
        {
            if (body == null) return 0;
            var type = parameter.ParameterType;
            var obj = body as JObject;
            var isList = typeof(IEnumerable).IsAssignableFrom(type);
            if (!IsSimple(type) && (obj == null ? isList : !isList && obj.Properties().All(p => type.GetProperties().Any(t => t.Name.Equals(p.Name, StringComparison.OrdinalIgnoreCase)))))
                return obj == null ? 2 : obj.Count + 2;
            return obj?.GetValue(parameter.Name, StringComparison.OrdinalIgnoreCase) != null ? 1 : 0;
        }

        static bool IsSimple(Type type)
        {
            type = Nullable.GetUnderlyingType(type) ?? type;
            return type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal) || type == typeof(DateTime) || type == typeof(Guid);
        }

        /// <summary>A query value as the parameter's type; a list from comma-separated values.</summary>
        public static object FromText(string text, Type type)
        {
            var plain = Nullable.GetUnderlyingType(type) ?? type;
            if (plain == typeof(string)) return text;
            if (string.IsNullOrEmpty(text))
                return type.IsValueType && Nullable.GetUnderlyingType(type) == null ? Activator.CreateInstance(type) : null;
            if (plain.IsEnum) return Enum.Parse(plain, text, true);
            if (plain == typeof(bool) && int.TryParse(text, out var number)) return number != 0;
            if (plain == typeof(DateTime))
                return DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, out var date) ? date : DateTime.Parse(text);
            if (IsSimple(plain)) return TypeDescriptor.GetConverter(plain).ConvertFromInvariantString(text);
            var element = plain.IsArray ? plain.GetElementType() : plain.GetGenericArguments().FirstOrDefault();
            if (element != null && typeof(IEnumerable).IsAssignableFrom(plain))
            {
                var list = (IList)Activator.CreateInstance(typeof(List<>).MakeGenericType(element));
                foreach (var item in text.Split(',', StringSplitOptions.RemoveEmptyEntries))
                    list.Add(FromText(item.Trim(), element));
                if (!plain.IsArray) return list;
                var array = Array.CreateInstance(element, list.Count);
                list.CopyTo(array, 0);
                return array;
            }
            return JsonConvert.DeserializeObject(text, plain);
        }
    }
}
