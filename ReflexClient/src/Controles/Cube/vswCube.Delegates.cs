namespace ReflexClient.Controles.Cube
{
    /// <summary>
    /// Delegate for the ProcessingStep Event.
    /// </summary>
    public delegate void vswCubeProcessingStepEventHandler(object sender, ref vswCubeProcessingStepEventArgs e);

    /// <summary>
    /// Delegate for the BuildConfirm Event.
    /// </summary>
    public delegate void vswCubeBuildConfirmEventHandler(object sender, ref vswCubeBuildConfirmEventArgs e);

    /// <summary>
    /// Delegate for the Clic Event.
    /// </summary>
    public delegate void vswCubeClicEventHandler(object sender, vswCubeClicEventArgs e);
}
