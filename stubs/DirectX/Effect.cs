// Stand-in for the effect (shader) framework of Managed DirectX (Microsoft.DirectX.Direct3D: Effect,
// EffectHandle, EffectDescription, ParameterDescription, ShaderFlags, FX). No shader is compiled or
// run: FromFile reads the effect file and lists its techniques (with their passes) and its top-level
// parameters (with their semantics), so handles, descriptions and pass counts come from the file;
// values set on parameters are kept with the effect.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace Microsoft.DirectX.Direct3D
{
    public enum ShaderFlags { None = 0 }

    public enum FX { None = 0 }

    /// <summary>Names one technique or one parameter of an effect.</summary>
    public class EffectHandle
    {
        internal readonly string Name;
        internal readonly string Semantic;
        internal readonly int Passes;

        internal EffectHandle(string name, string semantic, int passes)
        {
            Name = name; Semantic = semantic; Passes = passes;
        }
    }

    public struct EffectDescription
    {
        public int Parameters;
        public int Techniques;
    }

    /// <summary>
    /// Only Name and Semantic are filled here. The Managed DirectX description also gives the
    /// parameter's class, type, size and element count.
    /// </summary>
    public struct ParameterDescription
    {
        public string Name;
        public string Semantic;
    }

    public class Effect
    {
        private readonly List<EffectHandle> techniques = new List<EffectHandle>();
        private readonly List<EffectHandle> parameters = new List<EffectHandle>();
        private readonly Dictionary<EffectHandle, object> values = new Dictionary<EffectHandle, object>();
        private int begunPasses = -1;

        private Effect(string source)
        {
            Parse(source);
        }

        /// <summary>Reads the effect; the defines, include handler and pool are not used. A file with
        /// no technique gives an error text and no effect.</summary>
        public static Effect FromFile(Device device, string sourceDataFile, object preprocessorDefines, object includeFile,
                                      string skipConstants, ShaderFlags flags, EffectPool pool, out string compilationErrors)
        {
            Effect e = new Effect(File.ReadAllText(sourceDataFile));
            // Here a missing technique is the only error. A syntax or shader error in the file
            // gives no error text, whereas Managed DirectX compiles the effect and reports the
            // compiler's messages.
            compilationErrors = e.techniques.Count == 0 ? sourceDataFile + ": the effect has no technique." : "";
            return compilationErrors == "" ? e : null;
        }

        public static Effect FromFile(Device device, string sourceDataFile, object includeFile, string skipConstants,
                                      ShaderFlags flags, EffectPool pool)
        {
            string errors;
            Effect e = FromFile(device, sourceDataFile, null, includeFile, skipConstants, flags, pool, out errors);
            if (e == null) throw new InvalidOperationException(errors);
            return e;
        }

        private void Parse(string source)
        {
            // Comments out, then the top level is cut into statements; a brace block belongs to the
            // statement it follows.
            source = Regex.Replace(source, @"/\*.*?\*/|//[^\n]*", " ", RegexOptions.Singleline);
            int depth = 0;
            var statement = new StringBuilder();
            var block = new StringBuilder();
            foreach (char c in source)
            {
                if (c == '{') { depth++; if (depth == 1) continue; }
                if (c == '}')
                {
                    depth--;
                    if (depth == 0)
                    {
                        Match t = Regex.Match(statement.ToString(), @"^\s*technique\w*\s+(\w+)");
                        if (t.Success)
                        {
                            techniques.Add(new EffectHandle(t.Groups[1].Value, null,
                                Regex.Matches(block.ToString(), @"\bpass\b").Count));
                            statement.Clear();
                        }
                        else if (statement.ToString().Contains("("))
                        {
                            statement.Clear();  // a function body
                        }
                        block.Clear();
                        continue;
                    }
                }
                if (depth > 0) { block.Append(c); continue; }
                if (c == ';')
                {
                    AddParameter(statement.ToString());
                    statement.Clear();
                    continue;
                }
                statement.Append(c);
            }
        }

        private void AddParameter(string statement)
        {
            Match m = Regex.Match(statement,
                @"^\s*(?:(?:uniform|shared|const|extern|volatile)\s+)*(?!static\b|struct\b|typedef\b)\w+(?:\s*<[^>]*>)?\s+(\w+)\s*(?:\[[^\]]*\])?\s*(?::\s*(\w+))?");
            if (m.Success)
                parameters.Add(new EffectHandle(m.Groups[1].Value, m.Groups[2].Success ? m.Groups[2].Value : "", 0));
        }

        public EffectHandle Technique { get; set; }

        public EffectDescription Description
        {
            get { return new EffectDescription { Parameters = parameters.Count, Techniques = techniques.Count }; }
        }

        public EffectHandle GetTechnique(int index)
        {
            return index >= 0 && index < techniques.Count ? techniques[index] : null;
        }

        public EffectHandle GetTechnique(string name)
        {
            return techniques.Find(h => h.Name == name);
        }

        /// <summary>Only top-level parameters (parent null) are listed.</summary>
        public EffectHandle GetParameter(EffectHandle parameter, string name)
        {
            // A non-null parent always gives null here. Managed DirectX instead looks the name up
            // among that parameter's members, such as the fields of a struct parameter.
            return parameter == null ? parameters.Find(h => h.Name == name) : null;
        }

        public EffectHandle GetParameter(EffectHandle parameter, int index)
        {
            return parameter == null && index >= 0 && index < parameters.Count ? parameters[index] : null;
        }

        public EffectHandle GetParameterBySemantic(EffectHandle parameter, string semantic)
        {
            return parameter == null
                ? parameters.Find(h => string.Equals(h.Semantic, semantic, StringComparison.OrdinalIgnoreCase))
                : null;
        }

        public ParameterDescription GetParameterDescription(EffectHandle parameter)
        {
            return new ParameterDescription { Name = parameter.Name, Semantic = parameter.Semantic };
        }

        /// <summary>Returns the pass count of the current technique.</summary>
        public int Begin(FX flags)
        {
            if (Technique == null) throw new InvalidOperationException("No technique is set.");
            begunPasses = Technique.Passes;
            return begunPasses;
        }

        public void End() { begunPasses = -1; }

        public void BeginPass(int pass)
        {
            if (pass < 0 || pass >= begunPasses) throw new ArgumentOutOfRangeException("pass");
        }

        public void EndPass() { }

        /// <summary>Nothing to send: values are kept as they are set.</summary>
        public void CommitChanges() { }

        private void Set(EffectHandle parameter, object value)
        {
            if (parameter == null || !parameters.Contains(parameter)) throw new ArgumentException("Unknown parameter.");
            values[parameter] = value;
        }

        public void SetValue(EffectHandle parameter, BaseTexture value) { Set(parameter, value); }
        public void SetValue(EffectHandle parameter, bool value) { Set(parameter, value); }
        public void SetValue(EffectHandle parameter, int value) { Set(parameter, value); }
        public void SetValue(EffectHandle parameter, float value) { Set(parameter, value); }
        public void SetValue(EffectHandle parameter, bool[] value) { Set(parameter, value); }
        public void SetValue(EffectHandle parameter, int[] value) { Set(parameter, value); }
        public void SetValue(EffectHandle parameter, float[] value) { Set(parameter, value); }
        public void SetValue(EffectHandle parameter, Vector4 value) { Set(parameter, value); }
        public void SetValue(EffectHandle parameter, Vector4[] value) { Set(parameter, value); }
    }

    /// <summary>A pool of shared parameters; the stand-in shares nothing.</summary>
    public class EffectPool
    {
    }
}
