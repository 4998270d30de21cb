/*
 * Groups the samples of one component: a name, an express flag and a sample list fixed at
 * construction, plus a type-to-control dictionary that stays null until a caller assigns it.
 * ToString returns the name, so any list control that shows this object displays the component
 * name.
 */
using System;
using System.Collections.Generic;


using ComponentOwl.Samples;


namespace ComponentOwl.SamplesExplorer {

    /// <summary>
    /// Stores the items of samples for a particular component.
    /// </summary>

    internal sealed class ComponentItem {

        private readonly string                             componentName ;

        private readonly bool                               componentIsExpress ;

        /// <summary>
        /// Holds the caller's own list rather than a copy, so later changes to that list show
        /// through Samples.
        /// </summary>
        private          IList<SampleItem>                  samples ;

        /// <summary>
        /// Never initialised in this class; it stays null until SampleControls is set.
        /// </summary>
        private          Dictionary<Type, ISampleControl>   sampleControls ;


        #region Public read-only class interface

        public string ComponentName {
            get {
                return  componentName ;
            }
        }

        public bool ComponentIsExpress {
            get {
                return  componentIsExpress ;
            }
        }

        public IList<SampleItem> Samples {
            get {
                return  samples ;
            }
        }

        #endregion

        #region Public read-write class interface

        public Dictionary<Type, ISampleControl> SampleControls {
            get {
                return  sampleControls ;
            }

            set {
                sampleControls  =  value ;
            }

        }

        #endregion

        #region Class interface

        public ComponentItem(string componentName, bool componentIsExpress, IList<SampleItem> samples)
        {
            // Both checks run before any field is assigned, so a failed check leaves no partly
            // built object.
            Checks.CheckString(componentName, "componentName") ;
            Checks.CheckCollection(samples, "samples") ;

            this.componentName     =  componentName ;
            this.componentIsExpress  =  componentIsExpress ;
            this.samples           =  samples ;
        }

        #endregion

        /// <inheritdoc/>
        public override string ToString()
        {
            return  componentName ;
        }

    }

}
