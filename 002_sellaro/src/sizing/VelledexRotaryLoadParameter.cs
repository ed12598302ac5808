using sellaro.units;

namespace sellaro.sizing
{
	/// <summary>
	/// Velledex class to define the Rotary Load Segmentparamters.
	/// </summary>
    public class VelledexRotaryLoadParameter : RotaryLoadParameter
    {
        //Inertia of the Coupling
        private float m_fInertia;
        //Unit for the Inertia
        private int m_intInertiaUnit;
        //Entity of the Inertia
        private int m_intInertiaEntity;

        //Opposing Force
        private float m_fForce;
        //Unit for the Force
        private int m_intForceUnit;
        //Entity of the Force
        private int m_intForceEntity;

        //Diameter of the object. This is the distance between the conveyor 
        //radius and the line of action of the load 
        private float m_fDiameter;
        //Unit for the Diameter
        private int m_intDiameterUnit;
        //Entity of the Diameter
        private int m_intDiameterEntity;

        /// <summary>
        /// function for setting the coupling inertia and unit.
        /// </summary>
        /// <param name="param_Inertia"></param>
        /// <param name="InertiaUnit"></param>
        public virtual void setCouplingInertia(float param_Inertia, int InertiaUnit)
        {
            // Only the value and the unit are stored; the entity is fixed by the constructor to
            // the inertia intent.
            m_fInertia = param_Inertia;
            m_intInertiaUnit = InertiaUnit;
        }

        /// <summary>
        /// function for getting the Coupling Inertia
        /// </summary>
        /// <returns></returns>	
        public virtual float getCouplingInertia()
        {
            return m_fInertia;
        }

        /// <summary>
        /// function for getting the the value for the coupling inertia which is stored in SI
        /// </summary>
        /// <returns></returns>	
        public virtual float SICouplingInertia
        {
            get
            {
                // The conversion is done on every read, so the stored value always stays in the
                // unit in which it was entered.
                UnitConverter uc = new UnitConverter();
                // The SI value depends on the entity, unit and raw value together, so a unit
                // change made through the setter is reflected on the next read.
                return uc.ConvertToSI(m_fInertia, m_intInertiaEntity, m_intInertiaUnit);
            }

        }

        /// <summary>
        /// function for getting the value for the coupling inertia unit;
        /// </summary>
        /// <returns></returns>	
        public virtual int CouplingInertiaUnit
        {
            get
            {
                return m_intInertiaUnit;
            }

        }

        /// <summary>
        /// function for setting the Opposing Force and unit. 
        /// </summary>
        /// <param name="param_Force"></param>
        /// <param name="ForceUnit"></param>
        /// <returns></returns>
        public virtual void setOpposingForce(float param_Force, int ForceUnit)
        {
            m_fForce = param_Force;
            m_intForceUnit = ForceUnit;
        }

        /// <summary>
        /// function for getting the Force without unit.
        /// </summary>
        /// <returns>Force as float value.</returns>
        public virtual float getOpposingForce()
        {
            return m_fForce;
        }

        /// <summary>
        /// function for getting the value for the force stored in SI unit
        /// </summary>
        /// <returns></returns>	
        public virtual float SIOpposingForce
        {
            get
            {
                UnitConverter uc = new UnitConverter();
                // The force entity is set once by the constructor, so this conversion always
                // treats the value as a force.
                return uc.ConvertToSI(m_fForce, m_intForceEntity, m_intForceUnit);
            }

        }

        /// <summary>
        /// function for getting the value of Force unit
        /// </summary>
        /// <returns></returns>	
        public virtual int ForceUnit
        {
            get
            {
                return m_intForceUnit;
            }

        }

        /// <summary>
        /// function for setting the diameter and the associated unit.
        /// </summary>
        /// <param name="param_Diameter"></param>
        /// <param name="DiameterUnit"></param>
        /// <returns></returns>
        public virtual void setDiameter(float param_Diameter, int DiameterUnit)
        {
            m_fDiameter = param_Diameter;
            m_intDiameterUnit = DiameterUnit;
        }

        /// <summary>
        /// function for getting the diameter without unit
        /// </summary>
        /// <returns>Diameter as float</returns>
        public virtual float getDiameter()
        {
            return m_fDiameter;
        }

        /// <summary>
        /// function for getting the value for the diameter stored in SI unit.
        /// </summary>
        /// <returns></returns>	
        public virtual float SIDiameter
        {
            get
            {
                UnitConverter uc = new UnitConverter();
                // The diameter entity is set once by the constructor, so this conversion always
                // treats the value as a length.
                return uc.ConvertToSI(m_fDiameter, m_intDiameterEntity, m_intDiameterUnit);
            }

        }

        /// <summary>
        /// Function for getting the diameter unit.
        /// </summary>
        /// <returns></returns>	
        public virtual int DiameterUnit
        {
            get
            {
                return m_intDiameterUnit;
            }

        }
        /// <summary>
        /// This is the default constructor which initializes the entities of the
        /// Coupling Intertia, Opposing Force and Diameter.
        /// </summary>
        public VelledexRotaryLoadParameter()
            : base()
        {
            //Initialize the Member Variables
            m_intInertiaEntity = sellaro.units.UnitSelection.INTENT_INERTIA;
            // These entities must be assigned before any SI getter is read, because the converter
            // uses them to pick the quantity type.
            m_intForceEntity = sellaro.units.UnitSelection.INTENT_FORCE;
            m_intDiameterEntity = sellaro.units.UnitSelection.INTENT_LENGTH;

        }
    }
}
