namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Represents position of a player.</summary>
    internal enum PlayerPosition {
        /// <summary>Team member is officially considered as center.</summary>
        Centre,
        /// <summary>Team member is officially considered as defenceman.</summary>
        Defenceman,
        /// <summary>Team member is officially considered as forward.</summary>
        Forward,
        /// <summary>Team member is officially considered as goaltender.</summary>
        Goaltender,
        /// <summary>Team member is officially considered as left wing.</summary>
        LeftWing,
        /// <summary>Team member is officially considered as right wing.</summary>
        RightWing }
}
