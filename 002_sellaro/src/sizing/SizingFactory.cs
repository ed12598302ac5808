using System;

using sellaro.mechanicalcomponent;
using sellaro.motionprofile;

namespace sellaro.sizing {
	
	/// <summary>    
	/// This class is an 'abstract' class that provides methods to retrieve an object of 
	/// type MotionProfile or MechanicalComponent from the datastore. 
	/// The class can also save MotionProfile and MechanicalComponent objects   into the datastore.
	/// </summary>
	public  abstract class SizingFactory {
		
		/// <summary>
		/// Default constructor.
		/// </summary>
		public SizingFactory() {
		}

		/// <summary>
		/// This function loads a motion segment based on a selected segment number and load number from the datastore
		/// </summary>
		///<Param name="i">Segment Selection</param>
		///<Param name="j">load Number</param>
		///<return>Return MotionSegment</return>
		public abstract MotionSegment LoadSegment(int i, int j);


		/// <summary>
		/// This function load a motion profile based on a selected load number from the datastore
		/// </summary>
		///<Param name="i">load Number</param>
		///<return>Return MotionProfile</return>
		public abstract MotionProfile loadMotionProfile(int i);
		
		/// <summary>
		/// This function load a mechanical component based on a selected object and load number from the datastore
		/// </summary>
		/// <Param name="i">Mechanical Comp Type</param>
		/// <Param name="j">load Number</param>
		/// <return>Return MechanicalComponent</return>
		public abstract MechanicalComponent loadMechanicalComponent(int i, int j);
		
        /// <summary>
        /// Preferences are passed as a plain object, so the caller has to know the concrete type.
        /// </summary>
        public abstract object loadPreferences(int i);

		/// <summary>
		/// This function load a object application.
		/// </summary>
		/// <Param name="i">load Number</param>
		/// <return>
		///   Return  object
		/// </return>
		public abstract SizingApplication loadApplication(int i);

		
		/// <summary>
		/// This function load a Load Component.
		/// </summary>
		///<Param name="i">load Number</param>
		/// <return>
		///   Return  Load
		/// </return>
		public abstract Load loadLoadComponent(int i);

        /// <summary>
        /// This function load a Indexing profile constaining motion segments.
        /// </summary>
        ///<Param name="i">load Number</param>
        /// <return>
        ///   Return  IndexingProfile
        /// </return>
        public abstract IndexingProfile loadIndexingProfile(int i);

		/// <summary>
		/// This function save a mechanical component based on a selected load, mechanical component type  
		/// </summary>
		/// <Param name="i">Load Number</param>
		/// <Param name="j">Mechanical Comp Type</param>
		/// <Param name="MechanicalComponent ">Mechanical comp object</param>
        /// <return>
        ///   Return  Boolean
        /// </return>		
        public abstract bool saveMechanicalComponent(int i, int j, MechanicalComponent mechanicalcomponent);

        /// <summary>
        /// The save methods return a bool that reports success.
        /// </summary>
        public abstract bool savePreferences(int i, object obj);

		/// <summary>
		/// This function save a  application .
		/// </summary>
		///  <Param name="SizingApplication ">sizingapplication object</param>
        ///  <return>
        ///   Return  Boolean
        /// </return>		
		public abstract bool saveApplication(SizingApplication sizingapplication);

		/// <summary>
		/// This function save a motion object for a selected load .
		/// </summary>
		/// <Param name="i">Load number</Param>
		/// <Param name="MotionProfile ">Motion profile object</Param>
        ///  <return>
        ///   Return  Boolean
        /// </return>				
		public abstract bool saveMotionProfile( int i, MotionProfile motionprofile);
		
		/// <summary>
		/// This function save a motion segment object for a selected load and a motion segment.
		/// </summary>
		/// <Param name="i">Load number</Param>
		/// <Param name="j">Segment Selection</Param>
		/// <Param name="MotionSegment ">Motion segment object</Param>
        ///  <return>
        ///   Return  Boolean
        /// </return>
		
		public abstract bool saveSegment( int i, int j, MotionSegment motionsegment);

        /// <summary>
		/// This function save a load component object for a selected load .
		/// </summary>
		/// <Param name="i">Load number</Param>
		/// <Param name="Load ">Load Component object</Param>
        ///  <return>
        ///   Return  Boolean
        /// </return>
        public abstract bool saveLoadComponent(int i, Load load);

	    /// <summary>
		/// This function save a motion indexing profile object for a selected load.
		/// </summary>
		/// <Param name="i">Load number</Param>
		/// <Param name="indexingprofile ">Indexing profile object</Param>
        ///  <return>
        ///   Return  Boolean
        /// </return>
        public abstract bool saveIndexingProfile(int i, IndexingProfile indexingprofile);


	}
}
