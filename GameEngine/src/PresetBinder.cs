using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace GameEngine
{
    /// <summary>
    /// Lets BinaryFormatter build only the types a preset file holds (interface presets, axis
    /// presets); a file that names any other type is refused with a SerializationException.
    /// </summary>
    public class PresetBinder : SerializationBinder
    {
        static readonly Type[] presetTypes = { typeof(InterfaceSerialData), typeof(List<AxisDofData>), typeof(AxisDofData), typeof(AxisDofData[]), typeof(AxisGameData) };

        public override Type BindToType(string assemblyName, string typeName)
        {
            Type type = Type.GetType(typeName + ", " + assemblyName);
            if (!presetTypes.Contains(type))
                throw new SerializationException("Not a preset type: " + typeName);
            return type;
        }
    }
}
