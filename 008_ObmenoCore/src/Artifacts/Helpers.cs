/*
 * Classifies file names as backup artifact kinds. Each name is lowercased and tested with the Like
 * extension against one pattern per kind. GetArtifactType returns the first kind whose pattern
 * matches. IsArtifact tests a name against one chosen kind only.
 */
using System;
using System.Collections.Generic;
using Melvevan.Libraries.VelviTia.Extensions;

namespace Obmeno.Core.Artifacts
{
    public static class Helpers
    {
        /// <summary>
        /// The patterns are written in lowercase because both methods lowercase the name before
        /// matching.
        /// </summary>
        static Dictionary<ArtifactTemplateTypeEnum, string> _artifacts = new Dictionary<ArtifactTemplateTypeEnum, string>
        {
            { ArtifactTemplateTypeEnum.GenericObmeno, @"obmeno-????????-????-????-????-????????????-*" },
            { ArtifactTemplateTypeEnum.TrueDifferential, @"obmeno-master~????????-????-????-????-????????????~*" },
            { ArtifactTemplateTypeEnum.LegacyDifferential, @"obmeno-master~*~??????????" },
            { ArtifactTemplateTypeEnum.SnapshotOnly, @"obmeno-????????-????-????-????-????????????|*#*" }
        };

        public static ArtifactTemplateTypeEnum GetArtifactType(string name)
        {
            // A name without the "obmeno-" prefix, or a name that matches no pattern, yields None.
            if (name.ToLower().StartsWith("obmeno-"))
                foreach (var item in _artifacts)
                    if (name.ToLower().Like(item.Value)) return item.Key;

            return ArtifactTemplateTypeEnum.None;
        }

        public static bool IsArtifact(ArtifactTemplateTypeEnum type, string name)
        {
            if (name.ToLower().StartsWith("obmeno-"))
                switch (type)
                {
                    // For None, any name with the "obmeno-" prefix counts as an artifact.
                    case ArtifactTemplateTypeEnum.None: return true;
                    default:
                        // Every named member other than None has a key in _artifacts, because the
                        // aliases share values with the four keyed members.
                        return name.ToLower().Like(_artifacts[type]);
                }
            else
                return false;
        }

        public enum ArtifactTemplateTypeEnum
        {
            None,
            GenericObmeno,
            TrueDifferential,
            LegacyDifferential,
            SnapshotOnly,
            /// <summary>
            /// The aliases reuse the underlying values, so UserBackup equals GenericObmeno and
            /// looks up the same pattern.
            /// </summary>
            UserBackup = GenericObmeno, DifferentialMaster = TrueDifferential, LegacyDeDupeMaster = LegacyDifferential, SnapshotBackup = SnapshotOnly
        }
    }
}
