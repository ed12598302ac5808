/*
 * Extends the user-defined gearbox with four extra named parameters for gear type, frame size,
 * gear name and frame name, kept in the shared m_objHash table. It also lets callers read any
 * parameter's text value by key, and it counts as valid once efficiency is positive.
 */
using sellaro.mechanicalcomponent;
using sellaro.sizing;
using sellaro.units;
using sellaro.exception;

using quavavia.accessories;
namespace quavavia.mechanicalcomponent
{
    public class VelledexGearbox:UserDefinedGearBox
    {
        public const string GEARTYPE 	= "GEARTYPE";
	    public const string GEARNAME 	= "GEARNAME";
	    public const string FRAMESIZE 	= "FRAMESIZE";
	    public const string FRAMENAME 	= "FRAMENAME";

        public override bool Valid
        {
            get
            {
                bool flag = false;
               
                // Only efficiency is checked; none of the four added parameters affect validity.
                flag =  getSIValue("EFFICIENCY") >0;
                return flag;
            }
        }
        public virtual string getStringVal(string index)
	    {
		    Parameter p = (Parameter) m_objHash[index];
		    
		    // A key not registered in m_objHash gives a null lookup here, which is reported as a
		    // CollectionException rather than a null dereference.
		    if (p == null)
			    throw new sellaro.exception.CollectionException("Invalid index value. Please use constants as provided in the component class only");
		    
		    return p.StringValue;
	    }
        
        protected override void initializeParameters()
	    {
		    // Base parameters come first, so these four are added to the same table that
		    // getStringVal and getSIValue read.
		    base.initializeParameters();
		    
		    Parameter pGearType = new Parameter(GEARTYPE, 3, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
		    Parameter pFrameSize = new Parameter(FRAMESIZE, 3, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
		    Parameter pGearName = new Parameter(GEARNAME, 1, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
		    Parameter pFrameName = new Parameter(FRAMENAME, 1, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
            m_objHash[GEARTYPE] = pGearType;    
            m_objHash[FRAMESIZE] = pFrameSize;          
            m_objHash[GEARNAME] = pGearName;            
            m_objHash[FRAMENAME] = pFrameName;          
            pGearType = null;
            pFrameSize = null;
            pGearName = null;
            pFrameName = null;
	    }
    }
}
