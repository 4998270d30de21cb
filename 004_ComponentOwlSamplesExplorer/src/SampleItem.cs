/*
 * Describes one sample: its name, group, hint, options and the type of control that shows it, all
 * fixed by the constructor, plus one control instance attached later. The constructor checks
 * group, hint and control type for null and passes the name through Checks.CheckString. The
 * SampleControl setter checks each value against the stored control type, which ties the instance
 * to SampleControlType.
 */
using System;

using ComponentOwl.Samples;


namespace ComponentOwl.SamplesExplorer {

    /// <summary>
    /// Represents information for a particular sample, that is, its name,
    /// its group, description, options and <see cref="ISampleControl"/>
    /// implementation.
    /// </summary>

    internal sealed class SampleItem {

        private string              name ;

        private string              group ;

        private string              hint ;

        private SampleOptions       options ;

        private Type                sampleControlType ;

        /// <summary>
        /// Null until assigned through SampleControl; SamplesLoadingProvider creates and assigns it
        /// on the first load.
        /// </summary>
        private ISampleControl      sampleControl ;


        #region Public read-only class interface

        public string Name {
            get {
                return  name ;
            }
        }

        public string Group {
            get {
                return  group ;
            }
        }

        public string Hint {
            get {
                return  hint ;
            }
        }

        public SampleOptions Options {
            get {
                return  options ;
            }
        }

        public Type SampleControlType {
            get {
                return  sampleControlType ;
            }
        }

        #endregion

        #region Public read-write class interface

        public ISampleControl SampleControl {
            get {
                return  sampleControl ;
            }

            set {
                // The value is checked against sampleControlType before it is stored.
                Checks.CheckType(value, sampleControlType, "value") ;
                sampleControl  =  value ;
            }
        }

        #endregion

        #region Class interface

        public SampleItem(string name, string group, string hint, SampleOptions options, Type sampleControlType)
        {
            // Group and hint get only a null check, while the name goes through the separate
            // string check.
            Checks.CheckNotNull(group, "group") ;
            Checks.CheckString(name, "name") ;
            Checks.CheckNotNull(hint, "hint") ;
            Checks.CheckNotNull(sampleControlType, "sampleControlType") ;

            this.name               =  name ;
            this.group              =  group ;
            this.hint               =  hint ;
            // Options is stored without any check.
            this.options            =  options ;
            this.sampleControlType  =  sampleControlType ;
        }

        #endregion

    }

}
