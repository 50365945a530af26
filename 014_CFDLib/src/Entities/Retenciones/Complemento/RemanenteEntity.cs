using System.CodeDom.Compiler;

namespace CFDLib.Entities.Retenciones.Complemento
{
    public class RemanenteEntity
    {
        private decimal proporcionRem;

        public decimal ProporcionRem
        {
            get
            {
                return proporcionRem;
            }
            set
            {
                proporcionRem = value;
            }
        }

        [GeneratedCode("Entity Generator", "1.0.0.0")]
        public class FieldNames
        {
            [GeneratedCode("Entity Generator", "1.0.0.0")]
            public const string ProporcionRemanente = "ProporcionRem";
        }
    }
}
