/*
 * Holds a record's label, identifier and web part state as plain properties without validation, so
 * each getter returns exactly what was last set.
 */
using System;

namespace App.Migration
{
    public partial class Record
    {
        /// <summary>
        /// Starts empty rather than null, so Label reads as an empty string until set, though
        /// assigning null is still accepted.
        /// </summary>
        private string label = string.Empty;
        private Guid identifier = Guid.Empty;

        public string Label
        {
            get
            {
                return this.label;
            }
            set
            {
                this.label = value;
            }
        }

        /// <summary>
        /// Reads and writes Z2sGo directly.
        /// </summary>
        public WebPartRecord State
        {
            get
            {
                return this.Z2sGo;
            }
            set
            {
                this.Z2sGo = value;
            }
        }

        public Guid Identifier
        {
            get
            {
                return this.identifier;
            }
            set
            {
                this.identifier = value;
            }
        }
    }
}
